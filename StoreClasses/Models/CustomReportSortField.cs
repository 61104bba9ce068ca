/*
 * Pairs a sort option's display name with its SQL text for one report type.
 */
namespace StoreClasses.Models
{
	public class CustomReportSortField
	{
		public string ReportType { get; set; }
		public string SortDisplayName { get; set; }
		public string SortSQL { get; set; }
	}
}
