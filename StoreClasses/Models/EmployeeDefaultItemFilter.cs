/*
 * Stores one employee's default item filter as a string.
 */
namespace StoreClasses.Models
{
	public class EmployeeDefaultItemFilter
	{
		public string EmployeeID { get; set; }
		public string Filter { get; set; }
	}
}
