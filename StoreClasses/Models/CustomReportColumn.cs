/*
 * Ties a column's display name to its SQL text and input type for one report type.
 */
namespace StoreClasses.Models
{
	public class CustomReportColumn
	{
		public string ReportType { get; set; }
		public string DisplayName { get; set; }
		public string ColumnSQL { get; set; }
		public string InputType { get; set; }
	}
}
