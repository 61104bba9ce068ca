using System;

namespace StoreClasses
{
    /// <summary>
    /// What every vendor catalogue search row has besides its own fields.
    /// </summary>
    public abstract class VendorSearchResults
    {
        /// <summary>
        /// Filled when the filter asks for inventory information.
        /// </summary>
        public bool ExistsInInventory { get; set; }
        public double NewStock { get; set; }
        public double UsedStock { get; set; }
    }

    /// <summary>
    /// One row of a AEC catalogue search, shown in the vendor search grid.
    /// </summary>
    public class AECResults : VendorSearchResults
    {
        public string Artist { get; set; }
        public string Configuration { get; set; }
        public string Label { get; set; }
        public string MusicCat3 { get; set; }
        public string SKU { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public decimal ListPrice { get; set; }
    }

    /// <summary>
    /// One row of a AMS catalogue search, shown in the vendor search grid.
    /// </summary>
    public class AMSResults : VendorSearchResults
    {
        public string Artist { get; set; }
        public string Format { get; set; }
        public string Label { get; set; }
        public string Genre { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public decimal MSRP { get; set; }
        public decimal Cost { get; set; }
        public DateTime Street { get; set; }
    }

    /// <summary>
    /// One row of a BRE catalogue search, shown in the vendor search grid.
    /// </summary>
    public class BREResults : VendorSearchResults
    {
        public string SKU { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public string CategoryAbbreviation { get; set; }
        public string CategoryName { get; set; }
        public decimal CashBuyPriceComplete { get; set; }
        public decimal CashBuyPriceIncomplete { get; set; }
        public decimal CreditBuyPriceComplete { get; set; }
        public decimal CreditBuyPriceIncomplete { get; set; }
        public decimal UsedPriceComplete { get; set; }
        public decimal UsedPriceIncomplete { get; set; }
    }

    /// <summary>
    /// One row of a Ingram Entertainment catalogue search, shown in the vendor search grid.
    /// </summary>
    public class IngramEntResults : VendorSearchResults
    {
        public string SKU { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public string Category { get; set; }
        public string Department { get; set; }
        public string PlatGenre { get; set; }
        public string Publisher { get; set; }
        public decimal Cost { get; set; }
        public decimal Price { get; set; }
        /// <summary>
        /// Null for an item that is no preorder.
        /// </summary>
        public DateTime? Preorder { get; set; }
        public DateTime Street { get; set; }
    }

    /// <summary>
    /// One row of a Superfile catalogue search, shown in the vendor search grid.
    /// </summary>
    public class SuperfileResults : VendorSearchResults
    {
        public string Artist { get; set; }
        public string Configuration { get; set; }
        public string Category { get; set; }
        public string Description1 { get; set; }
        public string Description2 { get; set; }
        public string LabelStudioName { get; set; }
        public string SuperDCategory { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public decimal CostPrice { get; set; }
        public decimal RetailPrice { get; set; }
        public DateTime StreetDate { get; set; }
    }

    /// <summary>
    /// One row of a VGPC catalogue search, shown in the vendor search grid.
    /// </summary>
    public class VGPCResults : VendorSearchResults
    {
        public string SKU { get; set; }
        public string Title { get; set; }
        public string UPC { get; set; }
        public string CategoryAbbreviation { get; set; }
        public string CategoryName { get; set; }
        public string ASIN { get; set; }
        public string Genre { get; set; }
        public decimal CashBuyPriceComplete { get; set; }
        public decimal CashBuyPriceIncomplete { get; set; }
        public decimal CreditBuyPriceComplete { get; set; }
        public decimal CreditBuyPriceIncomplete { get; set; }
        public decimal UsedPriceComplete { get; set; }
        public decimal UsedPriceIncomplete { get; set; }
        public decimal MajorRetailerNew { get; set; }
        public decimal MajorRetailerTrade { get; set; }
        public decimal MajorRetailerUsed { get; set; }
        public decimal NewCash { get; set; }
        public decimal NewCredit { get; set; }
        public decimal NewPrice { get; set; }
        public DateTime ReleaseDate { get; set; }
    }
}
