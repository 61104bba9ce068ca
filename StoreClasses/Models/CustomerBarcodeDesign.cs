/*
 * Has the same four members as the barcode design record, held as a separate type.
 */
namespace StoreClasses.Models
{
	public class CustomerBarcodeDesign
	{
		public int BarcodeDesignID { get; set; }
		public string Description { get; set; }
		public string DesignScheme { get; set; }
		public bool SystemDesign { get; set; }
	}
}
