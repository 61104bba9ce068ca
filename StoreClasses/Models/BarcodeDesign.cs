/*
 * Describes a barcode design by ID, description, a scheme string and a system flag.
 */
namespace StoreClasses.Models
{
    public class BarcodeDesign
    {
        public int BarcodeDesignID { get; set; }
        public string Description { get; set; }
        public string DesignScheme { get; set; }
        public bool SystemDesign { get; set; }
    }
}
