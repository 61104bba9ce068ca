/*
 * Saved report: name, type, field list text, and integer header and body sizes.
 */
namespace StoreClasses.Models
{
	public class CustomReportTemplate
	{
		public string ReportName { get; set; }
		public string FieldList { get; set; }
		public string ReportType { get; set; }
		public int HeaderSize { get; set; }
		public int BodySize { get; set; }
	}
}
