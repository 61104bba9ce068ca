/*
 * Stores an employee's item grid field list as one string.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace StoreClasses.Models
{
	public class EmployeeItemGrid
	{
		public string EmployeeID { get; set; }
		public string GridFields { get; set; }
	}
}
