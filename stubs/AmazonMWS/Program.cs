// Stand-in for the Amazon MWS Products API (version 2011-10-01), answering the operations the
// store's AmazonMWS.AmazonProducts calls: GetMatchingProductForId (IdType UPC),
// GetMatchingProduct and GetLowestOfferListingsForASIN. Each request must be signed
// (signature version 2, HmacSHA256) with the secret key of a seller it holds.
// Its data is a folder the test or start writes; the files are read again on every request,
// each a header line naming the columns, then one row per line, tab-separated:
//   sellers.tsv   SellerId, AWSAccessKeyId, SecretKey, MarketplaceId
//   products.tsv  ASIN, UPC, ListPrice, then any item attributes (Title, Author, Binding, Manufacturer ...)
//   offers.tsv    ASIN, Condition (New or Used), LandedPrice
// Usage: AmazonMWS <datadir> [port]   (listens on http://127.0.0.1:<port>/, default 8732)
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.Xml.Linq;

XNamespace ns = "http://mws.amazonservices.com/schema/Products/2011-10-01";
XNamespace attr = "http://mws.amazonservices.com/schema/Products/2011-10-01/default.xsd";
string dataDir = Path.GetFullPath(args.Length > 0 ? args[0] : "data");
int port = args.Length > 1 ? int.Parse(args[1]) : 8732;
Directory.CreateDirectory(dataDir);

var listener = new HttpListener();
listener.Prefixes.Add($"http://127.0.0.1:{port}/");
listener.Start();
Console.WriteLine($"Amazon MWS Products stand-in on http://127.0.0.1:{port}/ (data: {dataDir})");
while (true)
{
    var ctx = listener.GetContext();
    int status = 200;
    XElement reply;
    try
    {
        string body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
        var form = HttpUtility.ParseQueryString(body);
        var p = form.AllKeys.ToDictionary(k => k, k => form[k]);
        string action = p.GetValueOrDefault("Action");
        Console.WriteLine($"{action} seller={p.GetValueOrDefault("SellerId")}");
        Authenticate(p, ctx.Request.Headers["Host"], ctx.Request.Url.AbsolutePath);
        // Lowest offer listings are grouped by condition alone and carry only the landed price,
        // whereas the real service groups by more qualifiers, such as fulfillment channel and
        // shipping time, and also returns the listing price and shipping.
        reply = action switch
        {
            "GetMatchingProductForId" => Response(action, p.Where(kv => kv.Key.StartsWith("IdList.Id.")).Select(kv =>
            {
                // Every IdType other than UPC is refused here, while the real
                // GetMatchingProductForId also takes others, such as ASIN, EAN, ISBN and
                // SellerSKU.
                if (p.GetValueOrDefault("IdType") != "UPC") throw new Refusal(400, "InvalidParameterValue", "Only IdType UPC is served.");
                var hits = Table("products.tsv").Where(r => r["UPC"] == kv.Value).ToList();
                var result = new XElement(ns + "GetMatchingProductForIdResult", new XAttribute("Id", kv.Value), new XAttribute("IdType", "UPC"));
                if (hits.Count == 0) return Failed(result, "InvalidParameterValue", $"Invalid UPC identifier {kv.Value} for marketplace {p["MarketplaceId"]}");
                result.Add(new XAttribute("status", "Success"), new XElement(ns + "Products", hits.Select(h => Product(h, p["MarketplaceId"]))));
                return result;
            })),
            "GetMatchingProduct" => Response(action, Asins(p).Select(asin =>
            {
                var hit = Table("products.tsv").FirstOrDefault(r => r["ASIN"] == asin);
                var result = new XElement(ns + "GetMatchingProductResult", new XAttribute("ASIN", asin));
                if (hit == null) return Failed(result, "InvalidParameterValue", $"Invalid ASIN {asin} for marketplace {p["MarketplaceId"]}");
                result.Add(new XAttribute("status", "Success"), Product(hit, p["MarketplaceId"]));
                return result;
            })),
            "GetLowestOfferListingsForASIN" => Response(action, Asins(p).Select(asin =>
                new XElement(ns + "GetLowestOfferListingsForASINResult", new XAttribute("ASIN", asin), new XAttribute("status", "Success"),
                    new XElement(ns + "Product", new XElement(ns + "LowestOfferListings",
                        Table("offers.tsv").Where(o => o["ASIN"] == asin).GroupBy(o => o["Condition"]).Select(g =>
                            new XElement(ns + "LowestOfferListing",
                                new XElement(ns + "Qualifiers", new XElement(ns + "ItemCondition", g.Key)),
                                new XElement(ns + "NumberOfOfferListingsConsidered", g.Count()),
                                new XElement(ns + "Price", Money("LandedPrice", g.Min(o => decimal.Parse(o["LandedPrice"]))))))))))),
            _ => throw new Refusal(400, "InvalidParameterValue", $"Action {action} is not served."),
        };
    }
    catch (Exception ex)
    {
        var r = ex as Refusal ?? new Refusal(500, "InternalError", ex.Message);
        status = r.Status;
        reply = new XElement(ns + "ErrorResponse", new XElement(ns + "Error", new XElement(ns + "Type", "Sender"), new XElement(ns + "Code", r.Code), new XElement(ns + "Message", r.Message)));
    }
    byte[] bytes = Encoding.UTF8.GetBytes(new XDocument(reply).ToString(SaveOptions.DisableFormatting));
    ctx.Response.StatusCode = status;
    ctx.Response.ContentType = "text/xml; charset=utf-8";
    ctx.Response.ContentLength64 = bytes.Length;
    ctx.Response.OutputStream.Write(bytes);
    ctx.Response.Close();
}

// The seller must be known with this access key and marketplace, and the signature must be the
// HmacSHA256 of the request with the seller's secret key.
void Authenticate(Dictionary<string, string> p, string host, string path)
{
    var seller = Table("sellers.tsv").FirstOrDefault(s => s["AWSAccessKeyId"] == p.GetValueOrDefault("AWSAccessKeyId"));
    if (seller == null) throw new Refusal(401, "InvalidAccessKeyId", "The AWS Access Key Id you provided does not exist in our records.");
    if (seller["SellerId"] != p.GetValueOrDefault("SellerId") || seller["MarketplaceId"] != p.GetValueOrDefault("MarketplaceId"))
        throw new Refusal(401, "AccessDenied", "Access to the seller or marketplace is denied.");
    // HmacSHA1 is refused here, though the real service accepts it with signature version 2.
    if (p.GetValueOrDefault("SignatureVersion") != "2" || p.GetValueOrDefault("SignatureMethod") != "HmacSHA256")
        throw new Refusal(400, "InvalidParameterValue", "Only signature version 2 with HmacSHA256 is served.");
    string query = string.Join("&", p.Where(kv => kv.Key != "Signature").OrderBy(kv => kv.Key, StringComparer.Ordinal).Select(kv => Encode(kv.Key) + "=" + Encode(kv.Value)));
    string toSign = "POST\n" + host.ToLowerInvariant() + "\n" + path + "\n" + query;
    string expected = Convert.ToBase64String(new HMACSHA256(Encoding.UTF8.GetBytes(seller["SecretKey"])).ComputeHash(Encoding.UTF8.GetBytes(toSign)));
    // The Timestamp parameter is not checked for age, unlike the real service, which rejects
    // requests whose time is too far off.
    if (expected != p.GetValueOrDefault("Signature"))
        throw new Refusal(403, "SignatureDoesNotMatch", "The request signature we calculated does not match the signature you provided.");
}

XElement Response(string action, IEnumerable<XElement> results) =>
    new XElement(ns + (action + "Response"), results, new XElement(ns + "ResponseMetadata", new XElement(ns + "RequestId", Guid.NewGuid())));

XElement Failed(XElement result, string code, string message)
{
    result.Add(new XAttribute("status", "ClientError"), new XElement(ns + "Error", new XElement(ns + "Type", "Sender"), new XElement(ns + "Code", code), new XElement(ns + "Message", message)));
    return result;
}

// The currency is always USD and the language en-US, whatever the marketplace, whereas the real
// service reports those of the marketplace.
XElement Product(Dictionary<string, string> row, string marketplace) =>
    new XElement(ns + "Product",
        new XElement(ns + "Identifiers", new XElement(ns + "MarketplaceASIN", new XElement(ns + "MarketplaceId", marketplace), new XElement(ns + "ASIN", row["ASIN"]))),
        new XElement(ns + "AttributeSets", new XElement(attr + "ItemAttributes", new XAttribute(XNamespace.Xml + "lang", "en-US"), new XAttribute(XNamespace.Xmlns + "ns2", attr),
            row.Where(kv => kv.Key != "ASIN" && kv.Key != "UPC" && kv.Value != "").Select(kv => kv.Key == "ListPrice"
                ? new XElement(attr + "ListPrice", new XElement(attr + "Amount", kv.Value), new XElement(attr + "CurrencyCode", "USD"))
                : new XElement(attr + kv.Key, kv.Value)))));

XElement Money(string name, decimal amount) =>
    new XElement(ns + name, new XElement(ns + "CurrencyCode", "USD"), new XElement(ns + "Amount", amount));

IEnumerable<string> Asins(Dictionary<string, string> p) => p.Where(kv => kv.Key.StartsWith("ASINList.ASIN.")).Select(kv => kv.Value);

// The rows of a data file as column-name to value maps (the first line names the columns).
List<Dictionary<string, string>> Table(string file)
{
    string path = Path.Combine(dataDir, file);
    var lines = File.Exists(path) ? File.ReadAllLines(path).Where(l => l.Trim() != "").Select(l => l.Split('\t')).ToList() : new List<string[]>();
    return lines.Skip(1).Select(l => lines[0].Select((c, i) => (c, v: i < l.Length ? l[i] : "")).ToDictionary(x => x.c, x => x.v)).ToList();
}

static string Encode(string value) =>
    string.Concat(Encoding.UTF8.GetBytes(value ?? "").Select(b => (b >= 'A' && b <= 'Z') || (b >= 'a' && b <= 'z') || (b >= '0' && b <= '9') || b == '-' || b == '_' || b == '.' || b == '~' ? ((char)b).ToString() : "%" + b.ToString("X2")));

class Refusal(int status, string code, string message) : Exception(message)
{
    public int Status { get; } = status;
    public string Code { get; } = code;
}
