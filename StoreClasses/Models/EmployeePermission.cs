/*
 * Records whether an employee has one named permission.
 */
namespace StoreClasses.Models
{
	public class EmployeePermission
	{
		public string EmployeeID { get; set; }
		public string PermissionName { get; set; }
		public bool HasPermission { get; set; }
	}
}
