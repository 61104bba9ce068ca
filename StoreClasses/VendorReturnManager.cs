/*
 * Reads vendor returns and purchase-order lines, and deletes return lines, through one Entity
 * Framework context that each manager instance holds. GetVendorReturns maps every Ret_Summary row
 * to a wrapper and fills null fields with defaults. NextVendorReturnNumber derives a new number
 * from the highest existing return number. DeleteVendorReturn removes a return's Ret_Details rows
 * unless an item has been accepted. GetOrderedQuantities joins one purchase order's PO_Details
 * rows with Inventories, can keep only one receipt day, and sorts by the chosen key. Exceptions
 * inside the try blocks become plain return values (1, false or null).
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace StoreClasses
{
	public class VendorReturnManager
	{
		#region Members

		/// <summary>
		/// Sort keys for GetOrderedQuantities: Name orders by Inventories.ItemName, Description by
		/// ItemDesc1, ItemID by ItemNum and ReceivedDate by PO_Details.LastDateReceived.
		/// </summary>
		public enum VendorReturnSortBy { Name, Description, ItemID, ReceivedDate }

		/// <summary>
		/// Created with the manager and shared by all its methods, so entity tracking and any
		/// pending changes carry over from one call to the next on the same instance.
		/// </summary>
		private Models.esc_v20Entities1 db = EntityUtility.getEntities();

		#endregion

		#region Methods

		/// <summary>
		/// Returns the valid VendorReturns in the system.
		/// </summary>
		public List<VendorReturnWrapper> GetVendorReturns()
		{
			// The mapping runs as one database query with no filter, so every Ret_Summary row is
			// returned. A null date comes back as the current date and time, and a null total
			// comes back as 0, so callers can't tell a missing value from a real one.
			return db.Ret_Summary.Select(z => new VendorReturnWrapper()
			{
				VendorReturnID = z.Ret_Number,
				DateCreated = z.DateTime ?? DateTime.Now,
				DateReturned = z.Ret_Date ?? DateTime.Now,
				Instructions = z.Instructions,
				LastModified = z.Last_Modified ?? DateTime.Now,
				Reference = z.Reference,
				ShipTo1 = z.ShipTo_1,
				ShipTo2 = z.ShipTo_2,
				ShipTo3 = z.ShipTo_3,
				ShipTo4 = z.ShipTo_4,
				ShipTo5 = z.ShipTo_5,
				ShipVia = z.Ship_Via,
				Status = z.Status,
				Terms = z.Terms,
				Cost = z.Total_Cost ?? 0.0M,
				CostAccepted = z.Total_Cost_Accepted ?? 0.0M,
				VendorID = z.Vendor_Number
			}).ToList();
		}

		/// <summary>
		/// Gets the next free order id.
		/// </summary>
		public int NextVendorReturnNumber()
		{
			try
			{
				// With existing numbers 3, 17 and 41, Max gives 41 and the result is 42.
				return db.Ret_Summary.Max(z => z.Ret_Number) + 1;
			}
			catch
			{
				// On an empty table, Max over a non-nullable column throws, and this path gives 1.
				// Any other failure, such as a lost connection, also ends here and gives 1.
				return 1;
			}
		}

		/// <summary>
		/// Returns true once SaveChanges succeeds and false when an accepted item blocks the delete
		/// or saving throws. The wrapper is built outside the try, so an exception from its
		/// constructor reaches the caller.
		/// </summary>
		public bool DeleteVendorReturn(int VendorReturnID)
		{
			// Check to make sure the return isn't being returned, if it is... it cannot be delted.
			VendorReturnWrapper p = new VendorReturnWrapper(VendorReturnID);
			// A return with any item accepted is never deleted, and nothing in the database is
			// touched in that case.
			if (p.Items.Count(z => z.QuantityAccepted > 0) > 0)
			{
				// Returns false before any row is marked, so the context has no pending deletes
				// from this call.
				return false;
			}

			// Go through and delete the return.
			try
			{
				// ToList loads the matching Ret_Details rows first, so their state is changed after
				// the query has finished. If no row matches, SaveChanges still runs and the method
				// returns true.
				foreach (var x in db.Ret_Details.Where(z => z.Ret_Number == VendorReturnID).ToList())
				{
					// Marking the row Deleted only queues the removal. Nothing leaves the database
					// until SaveChanges runs.
					db.Entry(x).State = System.Data.Entity.EntityState.Deleted;
				}

				// If this throws, the rows stay marked Deleted in the shared context, and a later
				// SaveChanges on the same manager will try to remove them again.
				db.SaveChanges();

				return true;
			}
			catch
			{
				return false;
			}

		}

		/// <summary>
		/// Builds one ItemSimple per PO_Details row of the purchase order, with its inventory
		/// details attached. When FilterDate is set, only rows received on that calendar day are
		/// kept. The four cases in each branch differ only in their orderby.
		/// </summary>
		public List<ItemSimple> GetOrderedQuantities(int PONumber, VendorReturnSortBy sortby, DateTime? FilterDate)
		{			
			try
			{
				List<ItemSimple> newlist = new List<ItemSimple>();

				// TruncateTime drops the time part on both sides. A row received at 15:40 matches
				// a FilterDate of the same day at 09:00. A row with a null LastDateReceived never
				// matches.
				if (FilterDate.HasValue)
				{
					switch (sortby)
					{
						case VendorReturnSortBy.Description:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum 
								 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
								 orderby Inv.ItemDesc1
								 select new ItemSimple()
								 {
									 // The join is an inner join, so PO lines whose ItemNum has no
									 // Inventories row are left out. The ordered quantity goes to
									 // exactly one side. For Quan_Ordered 5, Used true gives
									 // NewQuantity 0 and UsedQuantity 5, and Used false gives 5
									 // and 0. A null Quan_Ordered counts as 0 on both sides.
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.ItemID:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
								 orderby Inv.ItemNum
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.Name:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
								 orderby Inv.ItemName
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.ReceivedDate:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
								 orderby PODetails.LastDateReceived
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
					}
				}
				else
				{
					// With no date filter, every line of the purchase order is returned, received
					// or not.
					switch (sortby)
					{
						case VendorReturnSortBy.Description:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber
								 orderby Inv.ItemDesc1
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.ItemID:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber
								 orderby Inv.ItemNum
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.Name:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber
								 orderby Inv.ItemName
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
						case VendorReturnSortBy.ReceivedDate:
							newlist.AddRange(
								(from PODetails in db.PO_Details
								 join Inv in db.Inventories on PODetails.ItemNum equals Inv.ItemNum
								 where PODetails.PO_Number == PONumber
								 orderby PODetails.LastDateReceived
								 select new ItemSimple()
								 {
									 ItemID = Inv.ItemNum,
									 Category = Inv.Cat_ID,
									 Department = Inv.Dept_ID,
									 Description = Inv.ItemDesc1,
									 Description2 = Inv.ItemDesc2,
									 Name = Inv.ItemName,

									 // Ordered Quantitites
									 NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
									 UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0
								 }).ToList());
							break;
					}
				}

				// A sortby value outside the four named members matches no case, and the result is
				// an empty list.
				return newlist;

			}
			catch
			{
				// Null here means the query failed. An empty list means it ran and found no rows,
				// so callers must check for null before using the result.
				return null;
			}
		}

		#endregion
	}
}
