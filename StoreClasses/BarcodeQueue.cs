namespace StoreClasses
{
    /// <summary>
    /// Labels to print for one item: how many for new, used and second used price.
    /// </summary>
    public class BarcodeQueue
    {
        public string ItemID { get; set; }
        public int NewQuantity { get; set; }
        public int UsedQuantity { get; set; }
        public int Used2Quantity { get; set; }
    }
}
