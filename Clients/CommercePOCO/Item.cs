namespace CommercePOCO
{
    /// <summary>
    /// An item offered on the web shop, with the fields an import into the store's inventory takes.
    /// </summary>
    public class Item
    {
        public string ItemID { get; set; }
        public string ItemID2 { get; set; }
        public string ItemID3 { get; set; }
        public string CategoryID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string Description2 { get; set; }
        public string Location { get; set; }
        public string Manufacturer { get; set; }
        public string Manufacturer2 { get; set; }
        public string Note { get; set; }
        public bool Online { get; set; }
        public decimal Price { get; set; }
        public decimal UsedPrice { get; set; }
        public decimal Weight { get; set; }
    }

    /// <summary>
    /// An item offered on Amazon; the same fields as Item.
    /// </summary>
    public class AZItem : Item
    {
    }
}
