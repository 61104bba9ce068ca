/*
 * Entity Framework context that exposes each model type as a set for querying and saving store
 * data. It is built either from a connection string the caller passes or from the esc_v20Entities1
 * entry in the application's configuration. OnModelCreating throws, so the context relies on a
 * model supplied with the connection string rather than one built from the classes.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;

namespace StoreClasses.Models
{
	/// <summary>
	/// Tells Entity Framework to use EPOSEntityConfig as this context's code-based configuration.
	/// Its settings live in that class.
	/// </summary>
	[DbConfigurationType(typeof(POCO.EPOSEntityConfig))]
	public class esc_v20Entities1 : DbContext
	{
		/// <summary>
		/// Passes the string to DbContext as given. It must carry the entity model, because a plain
		/// database connection string makes Entity Framework build the model through
		/// OnModelCreating, which throws.
		/// </summary>
		public esc_v20Entities1(string connectionstring) :
			base(connectionstring)
		{
		}

		/// <summary>
		/// The name= prefix makes Entity Framework look up a connection string with this name in
		/// the application configuration, and it throws if none exists.
		/// </summary>
		public esc_v20Entities1()
			: base("name=esc_v20Entities1")
		{
		}

		/// <summary>
		/// Entity Framework calls this only when building a model from the classes. Throwing
		/// UnintentionalCodeFirstException stops that, so a model mismatch surfaces as an error
		/// rather than as a mapping inferred from the classes.
		/// </summary>
		protected override void OnModelCreating(DbModelBuilder modelBuilder)
		{
			throw new UnintentionalCodeFirstException();
		}

		/// <summary>
		/// Each DbSet is the query and change-tracking entry for one mapped type. They are virtual,
		/// so test doubles or proxies can override them.
		/// </summary>
		public virtual DbSet<Employee> Employees { get; set; }
		public virtual DbSet<EmployeePermission> EmployeePermissions { get; set; }
		public virtual DbSet<Setup> Setups { get; set; }
		public virtual DbSet<Setup_Expanded> Setup_Expanded { get; set; }
		public virtual DbSet<Station_Expanded> Station_Expanded { get; set; }
		public virtual DbSet<Messaging> Messagings { get; set; }
		public virtual DbSet<ToDo> ToDoes { get; set; }
		public virtual DbSet<Tax_Rate> Tax_Rate { get; set; }
		public virtual DbSet<Coupon_Layout> Coupon_Layout { get; set; }
		public virtual DbSet<EmployeeDashboard> EmployeeDashboards { get; set; }
		public virtual DbSet<Inventory> Inventories { get; set; }
		public virtual DbSet<StationManagement> StationManagements { get; set; }
		public virtual DbSet<Category> Categories { get; set; }
		public virtual DbSet<Department> Departments { get; set; }
		public virtual DbSet<Vendor> Vendors { get; set; }
		public virtual DbSet<Inventory_In> Inventory_In { get; set; }
		public virtual DbSet<Invoice_Itemized> Invoice_Itemized { get; set; }
		public virtual DbSet<Invoice_Totals> Invoice_Totals { get; set; }
		public virtual DbSet<PO_Details> PO_Details { get; set; }
		public virtual DbSet<PO_Summary> PO_Summary { get; set; }
		public virtual DbSet<EmployeeItemGrid> EmployeeItemGrids { get; set; }
		public virtual DbSet<Audit> Audits { get; set; }
		public virtual DbSet<DiscountCardPromo> DiscountCardPromos { get; set; }
		public virtual DbSet<PromotionCat> PromotionCats { get; set; }
		public virtual DbSet<PromotionDept> PromotionDepts { get; set; }
		public virtual DbSet<PromotionItem> PromotionItems { get; set; }
		public virtual DbSet<Promotion> Promotions { get; set; }
		public virtual DbSet<Action> Actions { get; set; }
		public virtual DbSet<AR_Transactions> AR_Transactions { get; set; }
		public virtual DbSet<Customer> Customers { get; set; }
		/// <summary>
		/// Customer_Notes and Customer_Expanded rows carry a CustNum but no navigation property, so
		/// reaching them from a Customer takes a separate query on these sets.
		/// </summary>
		public virtual DbSet<Customer_Notes> Customer_Notes { get; set; }
		public virtual DbSet<Customer_ShipTos> Customer_ShipTos { get; set; }
		public virtual DbSet<Customer_Expanded> Customer_Expanded { get; set; }
		public virtual DbSet<BarcodeDesign> BarcodeDesigns { get; set; }
		public virtual DbSet<LabelsToPrint> LabelsToPrints { get; set; }
		public virtual DbSet<EmployeeDefaultItemFilter> EmployeeDefaultItemFilters { get; set; }
		public virtual DbSet<Modifier> Modifiers { get; set; }
		public virtual DbSet<CustomerBarcodeDesign> CustomerBarcodeDesigns { get; set; }
		/// <summary>
		/// Discount cards can also be reached from each Customer through its DiscountCards
		/// collection.
		/// </summary>
		public virtual DbSet<DiscountCard> DiscountCards { get; set; }
		public virtual DbSet<WishList> WishLists { get; set; }
		public virtual DbSet<CustomReportColumn> CustomReportColumns { get; set; }
		public virtual DbSet<CustomReportFilter> CustomReportFilters { get; set; }
		public virtual DbSet<CustomReportTemplate> CustomReportTemplates { get; set; }
		public virtual DbSet<CustomReportType> CustomReportTypes { get; set; }
		public virtual DbSet<CustomReportSortField> CustomReportSortFields { get; set; }
		public virtual DbSet<Schedule> Schedules { get; set; }
		public virtual DbSet<CC_Trans> CC_Trans { get; set; }
		public virtual DbSet<Station> Stations { get; set; }
		public virtual DbSet<Customer_Identification> Customer_Identification { get; set; }
		public virtual DbSet<GCTransaction> GCTransactions { get; set; }
		public virtual DbSet<Ret_Details> Ret_Details { get; set; }
		public virtual DbSet<Ret_Summary> Ret_Summary { get; set; }
		public virtual DbSet<Resource> Resources { get; set; }
		public virtual DbSet<Ingram_Order_Types> Ingram_Order_Types { get; set; }
		public virtual DbSet<Ingram_PO_Items> Ingram_PO_Items { get; set; }
		public virtual DbSet<Ingram_PO_Status_Codes> Ingram_PO_Status_Codes { get; set; }
		public virtual DbSet<Ingram_PO_Summary> Ingram_PO_Summary { get; set; }
		public virtual DbSet<Ingram_POA_Items> Ingram_POA_Items { get; set; }
		public virtual DbSet<Ingram_POA_Status_Codes> Ingram_POA_Status_Codes { get; set; }
		public virtual DbSet<Ingram_POA_Summary> Ingram_POA_Summary { get; set; }
		public virtual DbSet<Ingram_Shipping_Codes> Ingram_Shipping_Codes { get; set; }
		public virtual DbSet<Ingram_Warehouse_Codes> Ingram_Warehouse_Codes { get; set; }
		public virtual DbSet<Appointment> Appointments { get; set; }
		public virtual DbSet<PhysicalInventoryCategory> PhysicalInventoryCategories { get; set; }
		public virtual DbSet<PhysicalInventoryDepartment> PhysicalInventoryDepartments { get; set; }
		public virtual DbSet<PhysicalInventoryScan> PhysicalInventoryScans { get; set; }
		public virtual DbSet<PhysicalInventorySetting> PhysicalInventorySettings { get; set; }
		public virtual DbSet<GiftCard> GiftCards { get; set; }
		public virtual DbSet<Invoice_Serial_Sales> Invoice_Serial_Sales { get; set; }
		public virtual DbSet<SpecialOrder> SpecialOrders { get; set; }
		/// <summary>
		/// PriceTable and PriceTableValue are linked both ways by navigation properties, so values
		/// can be loaded from their table or through this set.
		/// </summary>
		public virtual DbSet<PriceTable> PriceTables { get; set; }
		public virtual DbSet<PriceTableValue> PriceTableValues { get; set; }
		public virtual DbSet<Inventory_Rental_Info> Inventory_Rental_Info { get; set; }
		public virtual DbSet<Kit_Index> Kit_Index { get; set; }
		public virtual DbSet<Repair_Items> Repair_Items { get; set; }
		/// <summary>
		/// Repair_Notes rows point to a repair only by RepairID, and Repair has no notes
		/// collection, so notes are read from this set.
		/// </summary>
		public virtual DbSet<Repair_Notes> Repair_Notes { get; set; }
		public virtual DbSet<Repair> Repairs { get; set; }
		public virtual DbSet<Invoice_Totals_Notes> Invoice_Totals_Notes { get; set; }
	}
}
