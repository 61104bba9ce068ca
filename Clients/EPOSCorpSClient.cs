/*
 * Wraps each head-office operation as one typed call through ServiceClient.Invoke to the service
 * EPOSCorpS. The arguments go out as a JSON array in the order listed. The first Out value fills
 * message, and for GetItems the second fills totalRows. Result is converted to the declared return
 * type. A Fault answer throws, and a failed HTTP exchange also leaves the client Faulted, so
 * callers rebuild it through ClientUtility.Refresh.
 */
using System.Collections.Generic;
using CorpPOCO;
using EPOSCorpServiceS;

namespace Clients
{
    /// <summary>
    /// The head-office ("corp") service's operations. Each one is a call to the server; the out
    /// message is the server's answer text.
    /// </summary>
    public class EPOSCorpSClient : ServiceClient
    {
        /// <summary>
        /// Internal, so code outside the assembly builds the public CorpSClient instead; the
        /// service name fixes the URL path /EPOSCorpS/.
        /// </summary>
        internal EPOSCorpSClient(string ip, string port, Credentials credentials)
            : base(ip, port, credentials, "EPOSCorpS")
        {
        }

        public bool Test(out string message) => Invoke<bool>("Test", out message);
        public bool Notify(out string response, string request) => Invoke<bool>("Notify", out response, request);

        public Customer GetCustomer(out string message, string customerId) => Invoke<Customer>("GetCustomer", out message, customerId);
        /// <summary>
        /// Decimal results are read through Wire's settings, which parse JSON numbers as decimals,
        /// so the server's digits come back unchanged.
        /// </summary>
        public decimal GetCustomerBalance(out string message, string customerId) => Invoke<decimal>("GetCustomerBalance", out message, customerId);
        public bool SaveCustomer(out string message, Customer customer) => Invoke<bool>("SaveCustomer", out message, customer);
        public bool UpdateCustomer(out string message, Customer customer, string storeId) => Invoke<bool>("UpdateCustomer", out message, customer, storeId);
        public bool SaveCustomerTransaction(out string message, CustomerTransaction transaction) => Invoke<bool>("SaveCustomerTransaction", out message, transaction);

        public GiftCard GetGiftCard(out string message, string giftCardId) => Invoke<GiftCard>("GetGiftCard", out message, giftCardId);
        public decimal GetGiftCardBalance(out string message, string giftCardId) => Invoke<decimal>("GetGiftCardBalance", out message, giftCardId);
        public bool SaveGiftCard(out string message, GiftCard giftCard) => Invoke<bool>("SaveGiftCard", out message, giftCard);
        public bool SaveGiftCardTransaction(out string message, GiftCardTransaction transaction) => Invoke<bool>("SaveGiftCardTransaction", out message, transaction);

        public Item GetItem(out string message, string itemId) => Invoke<Item>("GetItem", out message, itemId);
        public bool SaveItem(out string message, Item item) => Invoke<bool>("SaveItem", out message, item);
        /// <summary>
        /// totalRows is the server's second Out value, read with an int cast, so an answer that
        /// carries fewer than two Out values throws; startRow and pageSize choose the page and
        /// ascending the direction of the sort.
        /// </summary>
        public List<Item> GetItems(out string message, out int totalRows, ItemFilter filter, ItemSortOptions sort, bool ascending, int startRow, int pageSize)
            => Invoke<List<Item>>("GetItems", out message, out totalRows, filter, sort, ascending, startRow, pageSize);
        public List<ItemStoreInformation> GetItemInformation(out string message, string itemId) => Invoke<List<ItemStoreInformation>>("GetItemInformation", out message, itemId);

        public Vendor GetVendor(out string message, string vendorId) => Invoke<Vendor>("GetVendor", out message, vendorId);
        public List<Store> GetStores(out string message) => Invoke<List<Store>>("GetStores", out message);
        public List<Option> GetOptions(out string message) => Invoke<List<Option>>("GetOptions", out message);
        /// <summary>
        /// These three use the overload without an out message, so whatever the server puts in Out
        /// is ignored and only Result is read.
        /// </summary>
        public List<string> GetDepartmentIDs() => Invoke<List<string>>("GetDepartmentIDs");
        public List<string> GetCategoryIDs() => Invoke<List<string>>("GetCategoryIDs");
        public List<string> GetVendorIDs() => Invoke<List<string>>("GetVendorIDs");
    }

    /// <summary>
    /// The head-office client the callers build from the server's address and port.
    /// </summary>
    public class CorpSClient : EPOSCorpSClient
    {
        /// <summary>
        /// The only public way to build the corp client; it adds nothing to EPOSCorpSClient, and
        /// ClientUtility.Refresh rebuilds it from the same IP, Port and Credentials.
        /// </summary>
        public CorpSClient(string ip, string port, Credentials credentials)
            : base(ip, port, credentials)
        {
        }
    }
}
