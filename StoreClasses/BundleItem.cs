/*
 * BundleItem is one component of a bundle: SaveOrUpdate stores only its ItemID and Quantity, while
 * FetchBundleWithItems also fills its name and prices when reading.
 */
namespace StoreClasses
{
    public class BundleItem
    {
        public string ItemID { get; set; }
        public string BundleItemID { get; set; }
        public string ItemName { get; set; }
        public int Quantity { get; set; }
        public decimal PricePerNew { get; set; }
        public decimal PricePerUsed { get; set; }
        public bool Used { get; set; }
    }
}
