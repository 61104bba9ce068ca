/*
 * Pairs a report type with its FromSQL text.
 */
namespace StoreClasses.Models
{
	public class CustomReportType
	{
		public string ReportType { get; set; }
		public string FromSQL { get; set; }
	}
}
