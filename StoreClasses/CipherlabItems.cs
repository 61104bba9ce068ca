/*
 * Holds one item's ID, used flag and quantity, without logic.
 */
namespace StoreClasses
{
    public class CipherlabItems
    {
        public string ItemID { get; set; }
        public bool Used { get; set; }
        public int Quantity { get; set; }
    }
}
