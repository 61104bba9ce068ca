namespace EPOSCorpServiceS
{
    /// <summary>
    /// Which items GetItems returns. A blank or null member does not filter. ItemID matches the start
    /// of any of the three item numbers; Name matches within the name or description; Manufacturer
    /// within the manufacturer; the three IDs match exactly (VendorID against any of the item's three
    /// vendors).
    /// </summary>
    public class ItemFilter
    {
        public string ItemID;
        public string Name;
        public string Manufacturer;
        public string DepartmentID;
        public string CategoryID;
        public string VendorID;
        public bool ShowOnlyActive;
    }

    /// <summary>
    /// The column GetItems sorts on; a new search sorts by ItemID.
    /// </summary>
    public enum ItemSortOptions
    {
        ItemID,
        Name,
        DepartmentID,
        CategoryID,
        VendorID,
        Manufacturer,
        Price
    }
}
