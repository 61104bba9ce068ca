/*
 * Maps each store-server operation to one typed call through ServiceClient.Invoke under the path
 * /EPOSStoreS/, with the same wire rules as the corp client. Arguments travel in the order listed,
 * the first Out value becomes message, and for GetOrders the second becomes totalRows. Entity
 * types come from CorpPOCO, except Order, which the alias makes CommercePOCO.Order with its list
 * of Shipments.
 */
using System.Collections.Generic;
using CorpPOCO;
using Order = CommercePOCO.Order;
using EPOSStoreServiceS;

namespace Clients
{
    /// <summary>
    /// The store server's client: the store's copies of the head-office records, its options,
    /// transfers, tasks and e-commerce orders. Each operation is a call to the server; the out
    /// message is the server's answer text.
    /// </summary>
    public class StoreSClient : ServiceClient
    {
        /// <summary>
        /// Unlike the corp client, this constructor is public, so callers and ClientUtility.Refresh
        /// build the store client directly.
        /// </summary>
        public StoreSClient(string ip, string port, Credentials credentials)
            : base(ip, port, credentials, "EPOSStoreS")
        {
        }

        public string GetServer(out string message) => Invoke<string>("GetServer", out message);
        /// <summary>
        /// The head-office address travels as two strings, ip then port, and the server receives
        /// them in that order.
        /// </summary>
        public bool SaveCorpAddress(out string message, string ip, string port) => Invoke<bool>("SaveCorpAddress", out message, ip, port);
        public List<Option> GetOptions(out string message) => Invoke<List<Option>>("GetOptions", out message);
        /// <summary>
        /// The whole option list goes as a single argument, serialized with Wire's reference
        /// handling.
        /// </summary>
        public bool SaveOptions(out string message, List<Option> options) => Invoke<bool>("SaveOptions", out message, options);

        public Category GetCategory(out string message, string categoryId) => Invoke<Category>("GetCategory", out message, categoryId);
        public Department GetDepartment(out string message, string departmentId) => Invoke<Department>("GetDepartment", out message, departmentId);
        public Vendor GetVendor(out string message, string vendorId) => Invoke<Vendor>("GetVendor", out message, vendorId);
        /// <summary>
        /// GetItem and SaveItem work on CorpPOCO.Item, the same type the corp client uses.
        /// </summary>
        public Item GetItem(out string message, string itemId) => Invoke<Item>("GetItem", out message, itemId);
        public bool SaveItem(out string message, Item item) => Invoke<bool>("SaveItem", out message, item);

        public Customer GetCustomer(out string message, string customerId) => Invoke<Customer>("GetCustomer", out message, customerId);
        public bool SaveCustomer(out string message, Customer customer) => Invoke<bool>("SaveCustomer", out message, customer);
        public bool SaveCustomerTransaction(out string message, CustomerTransaction transaction) => Invoke<bool>("SaveCustomerTransaction", out message, transaction);
        public bool SaveGiftCard(out string message, GiftCard giftCard) => Invoke<bool>("SaveGiftCard", out message, giftCard);
        public bool SaveGiftCardTransaction(out string message, GiftCardTransaction transaction) => Invoke<bool>("SaveGiftCardTransaction", out message, transaction);

        public bool SaveStoreTransfer(out string message, StoreTransfer transfer) => Invoke<bool>("SaveStoreTransfer", out message, transfer);
        public List<StoreTransfer> GetStoreTransfers(out string message, string storeId) => Invoke<List<StoreTransfer>>("GetStoreTransfers", out message, storeId);
        public bool SaveTask(out string message, Task task) => Invoke<bool>("SaveTask", out message, task);
        public bool UpdateTaskStatus(out string message, AssignedTask assignedTask) => Invoke<bool>("UpdateTaskStatus", out message, assignedTask);

        public int NewOrdersReceived(out string message) => Invoke<int>("NewOrdersReceived", out message);
        public Order GetOrder(out string message, int orderId) => Invoke<Order>("GetOrder", out message, orderId);
        /// <summary>
        /// OrderFilter has no members to send, so it narrows nothing. totalRows is read from the
        /// second Out value with an int cast, and an answer without it throws.
        /// </summary>
        public List<Order> GetOrders(out string message, out int totalRows, OrderFilter filter, int startRow, int pageSize)
            => Invoke<List<Order>>("GetOrders", out message, out totalRows, filter, startRow, pageSize);
    }
}
