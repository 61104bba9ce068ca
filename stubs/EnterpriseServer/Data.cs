// What the enterprise server stand-in keeps (data.json): the records both servers answer from,
// each kept without its links (Clients.Wire.Flat).
using System.Collections.Generic;
using CorpPOCO;
using Order = CommercePOCO.Order;

namespace EnterpriseServer
{
    class Data
    {
        public Dictionary<string, string> Users = new Dictionary<string, string>();
        public List<Item> Items = new List<Item>();
        public List<Vendor> Vendors = new List<Vendor>();
        public List<Category> Categories = new List<Category>();
        public List<Department> Departments = new List<Department>();
        public List<Customer> Customers = new List<Customer>();
        public List<CustomerTransaction> CustomerTransactions = new List<CustomerTransaction>();
        public List<GiftCard> GiftCards = new List<GiftCard>();
        public List<GiftCardTransaction> GiftCardTransactions = new List<GiftCardTransaction>();
        public List<Store> Stores = new List<Store>();
        public List<ItemStoreInformation> ItemStoreInformations = new List<ItemStoreInformation>();
        // The head office's options and the store server's own.
        public List<Option> Options = new List<Option>();
        public List<Option> StoreOptions = new List<Option>();
        public List<StoreTransfer> StoreTransfers = new List<StoreTransfer>();
        // Each transfer's items, under "<source store>/<transfer ID>".
        public Dictionary<string, List<StoreTransferItem>> StoreTransferItems = new Dictionary<string, List<StoreTransferItem>>();
        public List<Task> Tasks = new List<Task>();
        public List<AssignedTask> AssignedTasks = new List<AssignedTask>();
        public List<Order> Orders = new List<Order>();
        // Orders NewOrdersReceived has already counted.
        public List<int> OrdersReported = new List<int>();
        public List<string> Notifications = new List<string>();
        // Where the store server finds the head office ("ip:port").
        public string CorpAddress = "";
    }
}
