/*
 * Pairs an employee with a dashboard list held as one string.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace StoreClasses.Models
{
	public class EmployeeDashboard
	{
		public string Employee { get; set; }
		public string DashboardList { get; set; }
	}
}
