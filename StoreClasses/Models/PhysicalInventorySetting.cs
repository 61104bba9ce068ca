/*
 * One physical inventory setting, held as a parameter name and a string value.
 */
namespace StoreClasses.Models
{
	public class PhysicalInventorySetting
	{
		public PhysicalInventorySetting()
		{ }

		public string Parameter { get; set; }
		public string Value { get; set; }
	}
}
