namespace StoreClasses
{
    /// <summary>
    /// The paging and stock lookup every vendor catalogue search takes.
    /// </summary>
    public abstract class VendorSearchFilter
    {
        /// <summary>
        /// Set by the search: how many rows match.
        /// </summary>
        public int TotalRecords { get; set; }
        /// <summary>
        /// The first row of the page, counted from 0.
        /// </summary>
        public int StartRecord { get; set; }
        public int PageSize { get; set; } = 25;
        /// <summary>
        /// Also look up each result's stock in Inventory.
        /// </summary>
        public bool FillInventoryInformation { get; set; }
    }

    /// <summary>
    /// A search of the AEC music catalogue (aec..products): each set text is matched as a part, and the page to return.
    /// </summary>
    public class AECFilter : VendorSearchFilter
    {
        public enum AECSortBy { UPC, Title, Artist, SKU }

        public string Artist { get; set; }
        public string Category { get; set; }
        public string Configuration { get; set; }
        public string ItemID { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public AECSortBy SortField { get; set; }
    }

    /// <summary>
    /// A search of the AMS music catalogue (ams..products): each set text is matched as a part, and the page to return.
    /// </summary>
    public class AMSFilter : VendorSearchFilter
    {
        public enum AMSSortBy { UPC, Title, Artist }

        public string Artist { get; set; }
        public string Genre { get; set; }
        public string Format { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public AMSSortBy SortField { get; set; }
    }

    /// <summary>
    /// A search of the BRE price guide (bre..items): each set text is matched as a part, and the page to return.
    /// </summary>
    public class BREFilter : VendorSearchFilter
    {
        public enum BRESortBy { UPC, Title, CategoryAbbreviation }

        public string CategoryAbbreviation { get; set; }
        public string CategoryName { get; set; }
        public string SKU { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public BRESortBy SortField { get; set; }
    }

    /// <summary>
    /// A search of the Ingram Entertainment catalogue (ingent..products): each set text is matched as a part, and the page to return.
    /// </summary>
    public class IngramFilter : VendorSearchFilter
    {
        public enum IngEntSortBy { UPC, Title, Category, Department }

        public string Category { get; set; }
        public string Department { get; set; }
        public string SKU { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public string Publisher { get; set; }
        public IngEntSortBy SortField { get; set; }
    }

    /// <summary>
    /// A search of the Superfile catalogue (superfile..items): each set text is matched as a part, and the page to return.
    /// </summary>
    public class SuperfileFilter : VendorSearchFilter
    {
        public enum SuperfileSortBy { UPC, Title, Artist }

        public string Artist { get; set; }
        public string Category { get; set; }
        public string SuperDCategory { get; set; }
        public string Config { get; set; }
        public string LabelStudio { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public SuperfileSortBy SortField { get; set; }
    }

    /// <summary>
    /// A search of the VGPC price guide (vgpc..itemsnew): each set text is matched as a part, and the page to return.
    /// </summary>
    public class VGPCFilter : VendorSearchFilter
    {
        public enum VGPCSortBy { UPC, Title, CategoryAbbreviation }

        public string CategoryAbbreviation { get; set; }
        public string CategoryName { get; set; }
        public string SKU { get; set; }
        public string UPC { get; set; }
        public string Title { get; set; }
        public VGPCSortBy SortField { get; set; }
    }
}
