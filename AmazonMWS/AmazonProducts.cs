using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace AmazonMWS
{
    /// <summary>
    /// The store's client of the Amazon MWS Products API (version 2011-10-01) for the quick import:
    /// finds an item's ASIN by its UPC and reads one ASIN's catalogue data and lowest offers.
    /// Requests are MWS query-string requests, signed with the seller's secret key (signature
    /// version 2, HmacSHA256). The service address is the appSettings key AmazonMWSAddress of the
    /// program's config, by default Amazon's own Products address.
    /// </summary>
    public class AmazonProducts
    {
        private const string DefaultAddress = "https://mws.amazonservices.com/Products/2011-10-01";
        private static readonly XNamespace ns = "http://mws.amazonservices.com/schema/Products/2011-10-01";
        private static readonly XNamespace attr = "http://mws.amazonservices.com/schema/Products/2011-10-01/default.xsd";

        private readonly string awsKey;
        private readonly string secretKey;
        private readonly string merchantId;
        private readonly string marketplaceId;

        public AmazonProducts(string AWSKey, string SecretKey, string MerchantID, string MarketplaceID)
        {
            awsKey = AWSKey;
            secretKey = SecretKey;
            merchantId = MerchantID;
            marketplaceId = MarketplaceID;
        }

        /// <summary>
        /// The ASIN of the first product whose UPC is the given one, or "" when the marketplace has
        /// none. A refused or failed request throws.
        /// </summary>
        public string GetItemASINByID(string UPC)
        {
            XElement result = Call("GetMatchingProductForId", new Dictionary<string, string> { { "IdType", "UPC" }, { "IdList.Id.1", UPC } })
                .Element(ns + "GetMatchingProductForIdResult");
            if (result == null || (string)result.Attribute("status") != "Success")
                return "";
            XElement asin = result.Descendants(ns + "ASIN").FirstOrDefault();
            return asin == null ? "" : asin.Value;
        }

        /// <summary>
        /// The catalogue data of one ASIN as an item: title, author or artist, binding,
        /// manufacturer, list price, and the lowest new and used offers as its prices. Gives null
        /// and the reason in ErrorMessage when the ASIN is unknown or the request fails.
        /// </summary>
        public CorpPOCO.Item GetItemByASIN(string ASIN, out string ErrorMessage)
        {
            ErrorMessage = "";
            try
            {
                XElement result = Call("GetMatchingProduct", new Dictionary<string, string> { { "ASINList.ASIN.1", ASIN } })
                    .Element(ns + "GetMatchingProductResult");
                if (result == null || (string)result.Attribute("status") != "Success")
                {
                    ErrorMessage = result == null ? "No result" : (string)result.Descendants(ns + "Message").FirstOrDefault() ?? (string)result.Attribute("status");
                    return null;
                }
                XElement a = result.Descendants(attr + "ItemAttributes").First();
                CorpPOCO.Item item = new CorpPOCO.Item();
                item.ItemID2 = ASIN;
                item.Name = (string)a.Element(attr + "Title");
                item.Description = (string)(a.Element(attr + "Author") ?? a.Element(attr + "Artist") ?? a.Element(attr + "Creator"));
                item.Description2 = (string)a.Element(attr + "Binding");
                item.Manufacturer = (string)(a.Element(attr + "Manufacturer") ?? a.Element(attr + "Brand"));
                item.RetailPrice = Amount(a.Element(attr + "ListPrice"));

                XElement offers = Call("GetLowestOfferListingsForASIN", new Dictionary<string, string> { { "ASINList.ASIN.1", ASIN } })
                    .Element(ns + "GetLowestOfferListingsForASINResult");
                if (offers != null && (string)offers.Attribute("status") == "Success")
                {
                    item.Price = LowestOffer(offers, "New");
                    item.UsedPrice = LowestOffer(offers, "Used");
                }
                return item;
            }
            catch (Exception ex)
            {
                ErrorMessage = ex.Message;
                return null;
            }
        }

        private static decimal LowestOffer(XElement offers, string condition)
        {
            var prices = offers.Descendants(ns + "LowestOfferListing")
                .Where(l => (string)l.Element(ns + "Qualifiers").Element(ns + "ItemCondition") == condition)
                .Select(l => Amount(l.Element(ns + "Price").Element(ns + "LandedPrice")))
                .ToList();
            return prices.Count == 0 ? 0 : prices.Min();
        }

        private static decimal Amount(XElement money)
        {
            XElement amount = money == null ? null : money.Elements().FirstOrDefault(e => e.Name.LocalName == "Amount");
            return amount == null ? 0 : decimal.Parse(amount.Value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Sends one signed Products request and returns the root of its answer. An error answer
        /// (a refused signature, an unknown seller) throws with the service's message.
        /// </summary>
        private XElement Call(string action, Dictionary<string, string> values)
        {
            Uri address = new Uri(ConfigurationManager.AppSettings["AmazonMWSAddress"] ?? DefaultAddress);
            var parameters = new SortedDictionary<string, string>(values, StringComparer.Ordinal)
            {
                { "AWSAccessKeyId", awsKey },
                { "Action", action },
                { "SellerId", merchantId },
                { "MarketplaceId", marketplaceId },
                { "SignatureMethod", "HmacSHA256" },
                { "SignatureVersion", "2" },
                { "Timestamp", DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture) },
                { "Version", "2011-10-01" },
            };
            string query = string.Join("&", parameters.Select(p => Encode(p.Key) + "=" + Encode(p.Value)));
            string host = address.IsDefaultPort ? address.Host : address.Host + ":" + address.Port;
            string toSign = "POST\n" + host.ToLowerInvariant() + "\n" + address.AbsolutePath + "\n" + query;
            string signature;
            using (var hmac = new HMACSHA256(Encoding.UTF8.GetBytes(secretKey ?? "")))
                signature = Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(toSign)));
            byte[] body = Encoding.UTF8.GetBytes(query + "&Signature=" + Encode(signature));

            var request = (HttpWebRequest)WebRequest.Create(address);
            request.Method = "POST";
            request.ContentType = "application/x-www-form-urlencoded; charset=utf-8";
            request.UserAgent = "AmazonMWS/1.0 (Language=C#)";
            request.ContentLength = body.Length;
            using (Stream s = request.GetRequestStream())
                s.Write(body, 0, body.Length);
            try
            {
                using (var response = (HttpWebResponse)request.GetResponse())
                    return XDocument.Load(response.GetResponseStream()).Root;
            }
            catch (WebException ex) when (ex.Response != null)
            {
                XElement error = XDocument.Load(ex.Response.GetResponseStream()).Root;
                throw new InvalidOperationException(error.Descendants().FirstOrDefault(e => e.Name.LocalName == "Message")?.Value ?? ex.Message);
            }
        }

        /// <summary>RFC 3986 percent-encoding, as MWS signs it: unreserved characters stay.</summary>
        private static string Encode(string value)
        {
            var sb = new StringBuilder();
            foreach (byte b in Encoding.UTF8.GetBytes(value ?? ""))
            {
                char c = (char)b;
                if ((c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z') || (c >= '0' && c <= '9') || c == '-' || c == '_' || c == '.' || c == '~')
                    sb.Append(c);
                else
                    sb.Append('%').Append(b.ToString("X2"));
            }
            return sb.ToString();
        }
    }
}
