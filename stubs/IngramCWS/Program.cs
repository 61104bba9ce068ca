// Stand-in for Ingram's companion content service (SOAP 1.1 over HTTP, namespace
// http://ingrambook.com/CompDataAccess/companion), answering the operations CWSCWSReference's CWS.CWS calls:
// testLogin and the query-type 1-4 search (SearchRequestTypes1234).
// Its data is a folder the test or start writes; both files are read again on every request:
//   accounts.tsv  UserName<TAB>Password per line (the accounts the UserInfo header may sign in with)
//   products.tsv  a header line naming the columns (EAN, ISBN, UPC, Title, Contributor, Category,
//                 Format, Publisher, PubDate, Status, ListPrice), then one product per line.
// Query types: 1 EAN, 2 ISBN, 3 UPC (exact), 4 title (every word of the query in the title).
// Usage: IngramCWS <datadir> [port]   (listens on http://127.0.0.1:<port>/, default 8731)
using System.Net;
using System.Text;
using System.Xml.Linq;

const string Ns = "http://ingrambook.com/CompDataAccess/companion";
XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
XNamespace cws = Ns;
string dataDir = Path.GetFullPath(args.Length > 0 ? args[0] : "data");
int port = args.Length > 1 ? int.Parse(args[1]) : 8731;
Directory.CreateDirectory(dataDir);

var listener = new HttpListener();
listener.Prefixes.Add($"http://127.0.0.1:{port}/");
listener.Start();
Console.WriteLine($"Ingram companion stand-in on http://127.0.0.1:{port}/ (data: {dataDir})");
while (true)
{
    var ctx = listener.GetContext();
    int status = 200;
    XElement reply;
    try
    {
        var envelope = XDocument.Load(ctx.Request.InputStream);
        var request = envelope.Root.Element(soap + "Body").Elements().First();
        var user = envelope.Root.Element(soap + "Header")?.Element(cws + "UserInfo");
        bool signedIn = SignedIn(user?.Element(cws + "UserName")?.Value, user?.Element(cws + "Password")?.Value);
        Console.WriteLine($"{request.Name.LocalName} user={user?.Element(cws + "UserName")?.Value} signedIn={signedIn}");
        switch (request.Name.LocalName)
        {
            case "testLogin":
                reply = new XElement(cws + "testLoginResponse", new XElement(cws + "testLoginResult", signedIn ? 1 : 0));
                break;
            case "SearchRequestTypes1234":
                if (!signedIn) throw new UnauthorizedAccessException("Invalid user name or password.");
                reply = new XElement(cws + "SearchRequestTypes1234Response",
                    new XElement(cws + "SearchRequestTypes1234Result", Search(
                        (int)request.Element(cws + "queryType"), (string)request.Element(cws + "query") ?? "",
                        (int?)request.Element(cws + "startRecord") ?? 1, (int?)request.Element(cws + "endRecord") ?? 1)));
                break;
            default:
                throw new NotSupportedException("Operation " + request.Name.LocalName + " is not served.");
        }
    }
    catch (Exception ex)
    {
        status = 500;
        reply = new XElement(soap + "Fault", new XElement("faultcode", ex is UnauthorizedAccessException ? "soap:Client" : "soap:Server"), new XElement("faultstring", ex.Message));
    }
    byte[] bytes = Encoding.UTF8.GetBytes(new XDocument(new XElement(soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", soap), new XElement(soap + "Body", reply))).ToString(SaveOptions.DisableFormatting));
    ctx.Response.StatusCode = status;
    ctx.Response.ContentType = "text/xml; charset=utf-8";
    ctx.Response.ContentLength64 = bytes.Length;
    ctx.Response.OutputStream.Write(bytes);
    ctx.Response.Close();
}

bool SignedIn(string name, string password) =>
    name != null && ReadLines("accounts.tsv").Any(l => l.Length >= 2 && l[0] == name && l[1] == password);

// The matching products from startRecord to endRecord (1-based), with the number of matches.
XElement Search(int queryType, string query, int start, int end)
{
    var lines = ReadLines("products.tsv");
    if (lines.Count == 0) return new XElement("Results", new XAttribute("Count", 0));
    string[] columns = lines[0];
    var products = lines.Skip(1).Select(l => columns.Select((c, i) => (c, v: i < l.Length ? l[i] : "")).ToDictionary(p => p.c, p => p.v));
    string[] words = query.Split(' ', StringSplitOptions.RemoveEmptyEntries);
    var hits = queryType switch
    {
        1 => products.Where(p => p["EAN"] == query),
        2 => products.Where(p => p["ISBN"] == query),
        3 => products.Where(p => p["UPC"] == query),
        4 => products.Where(p => words.Length > 0 && words.All(w => p["Title"].Contains(w, StringComparison.OrdinalIgnoreCase))),
        _ => throw new ArgumentException("Unknown query type " + queryType),
    };
    var list = hits.ToList();
    return new XElement("Results", new XAttribute("Count", list.Count),
        list.Skip(Math.Max(start, 1) - 1).Take(Math.Max(end - Math.Max(start, 1) + 1, 0))
            .Select(p => new XElement("Product", p.Select(kv => new XElement(kv.Key, kv.Value)))));
}

List<string[]> ReadLines(string file)
{
    string path = Path.Combine(dataDir, file);
    return File.Exists(path) ? File.ReadAllLines(path).Where(l => l.Trim() != "").Select(l => l.Split('\t')).ToList() : new List<string[]>();
}
