using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A department being counted in the physical inventory.
	/// </summary>
	public partial class PhysicalInventoryDepartment
	{
		public string DepartmentID { get; set; }
	}
}
