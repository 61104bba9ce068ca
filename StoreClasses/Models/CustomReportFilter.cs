/*
 * Names a filter string and its filter type for one report type.
 */
namespace StoreClasses.Models
{
	public class CustomReportFilter
	{
		public string FilterName { get; set; }
		public string ReportType { get; set; }
		public string Filter { get; set; }
		public string FilterType { get; set; }
	}
}
