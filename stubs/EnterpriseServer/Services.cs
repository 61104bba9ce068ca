// The operations of the two servers the stand-in plays; each public method is one operation,
// called by name with the clients' arguments. Saves replace the record with the same key.
using System;
using System.Collections.Generic;
using System.Linq;
using Clients;
using CorpPOCO;
using EPOSCorpServiceS;
using EPOSStoreServiceS;
using Order = CommercePOCO.Order;

namespace EnterpriseServer
{
    // The records both servers keep.
    abstract class Services
    {
        protected readonly Data data;
        protected readonly string user;

        protected Services(Data data, string user)
        {
            this.data = data;
            this.user = user;
        }

        protected static T Find<T>(List<T> list, Func<T, bool> match, out string message)
        {
            T found = list.FirstOrDefault(match);
            message = found == null ? "Not Found" : "OK";
            return found == null ? found : Wire.Copy(found);
        }

        protected static bool Put<T>(List<T> list, T record, Func<T, bool> sameKey, out string message)
        {
            list.RemoveAll(r => sameKey(r));
            list.Add(Wire.Copy(record));
            message = "OK";
            return true;
        }

        public Customer GetCustomer(out string message, string customerId) => Find(data.Customers, c => c.CustomerID == customerId, out message);
        public bool SaveCustomer(out string message, Customer customer) => Put(data.Customers, customer, c => c.CustomerID == customer.CustomerID, out message);

        // A transaction moves the customer's balance by its amount.
        public bool SaveCustomerTransaction(out string message, CustomerTransaction transaction)
        {
            Customer customer = data.Customers.FirstOrDefault(c => c.CustomerID == transaction.CustomerID);
            if (customer != null)
                customer.Balance = customer.Balance.GetValueOrDefault() + transaction.Amount;
            return Put(data.CustomerTransactions, transaction, t => t.TransactionID == transaction.TransactionID && t.StoreID == transaction.StoreID, out message);
        }

        public bool SaveGiftCard(out string message, GiftCard giftCard) => Put(data.GiftCards, giftCard, g => g.GiftCardID == giftCard.GiftCardID, out message);

        // A transaction moves the card's balance by its amount.
        public bool SaveGiftCardTransaction(out string message, GiftCardTransaction transaction)
        {
            GiftCard card = data.GiftCards.FirstOrDefault(g => g.GiftCardID == transaction.GiftCardID);
            if (card != null)
                card.Balance += transaction.Amount;
            return Put(data.GiftCardTransactions, transaction, t => t.TransactionID == transaction.TransactionID && t.StoreID == transaction.StoreID, out message);
        }

        // The item comes with its department, category and vendors.
        public Item GetItem(out string message, string itemId)
        {
            Item item = Find(data.Items, i => i.ItemID == itemId, out message);
            if (item != null)
            {
                item.Department = Find(data.Departments, d => d.DepartmentID == item.DepartmentID, out string m1);
                item.Category = Find(data.Categories, c => c.CategoryID == item.CategoryID, out string m2);
                item.Vendor = Find(data.Vendors, v => v.VendorID == item.VendorID, out string m3);
                item.Vendor1 = Find(data.Vendors, v => v.VendorID == item.VendorID2, out string m4);
                item.Vendor2 = Find(data.Vendors, v => v.VendorID == item.VendorID3, out string m5);
            }
            return item;
        }

        // The department, category and vendors the item is sent with are saved with it.
        public bool SaveItem(out string message, Item item)
        {
            if (item.Department != null)
                Put(data.Departments, item.Department, d => d.DepartmentID == item.Department.DepartmentID, out message);
            if (item.Category != null)
                Put(data.Categories, item.Category, c => c.CategoryID == item.Category.CategoryID, out message);
            foreach (Vendor vendor in new[] { item.Vendor, item.Vendor1, item.Vendor2 }.Where(v => v != null))
                Put(data.Vendors, vendor, v => v.VendorID == vendor.VendorID, out message);
            return Put(data.Items, item, i => i.ItemID == item.ItemID, out message);
        }

        public Vendor GetVendor(out string message, string vendorId) => Find(data.Vendors, v => v.VendorID == vendorId, out message);
    }

    class CorpService : Services
    {
        public CorpService(Data data, string user) : base(data, user) { }

        public bool Test(out string message)
        {
            message = "Connected to the head-office server as " + user;
            return true;
        }

        public bool Notify(out string response, string request)
        {
            data.Notifications.Add(request);
            response = "Received";
            return true;
        }

        public decimal GetCustomerBalance(out string message, string customerId) => GetCustomer(out message, customerId)?.Balance ?? 0;

        // Saves the customer and gives every other store a task to take the change.
        public bool UpdateCustomer(out string message, Customer customer, string storeId)
        {
            Task task = new Task { TaskID = data.Tasks.Select(t => t.TaskID).DefaultIfEmpty().Max() + 1, Source = storeId, Type = "Customer", Object = "Customer", ObjectID = customer.CustomerID, Date = DateTime.Now };
            data.Tasks.Add(task);
            foreach (Store store in data.Stores.Where(s => s.StoreID != storeId))
                data.AssignedTasks.Add(new AssignedTask { TaskID = task.TaskID, Source = storeId, Destination = store.StoreID, Status = "New" });
            return SaveCustomer(out message, customer);
        }

        public GiftCard GetGiftCard(out string message, string giftCardId) => Find(data.GiftCards, g => g.GiftCardID == giftCardId, out message);
        public decimal GetGiftCardBalance(out string message, string giftCardId) => GetGiftCard(out message, giftCardId)?.Balance ?? 0;

        public List<Item> GetItems(out string message, out int totalRows, ItemFilter filter, ItemSortOptions sort, bool ascending, int startRow, int pageSize)
        {
            IEnumerable<Item> found = data.Items.Where(i =>
                (string.IsNullOrEmpty(filter.ItemID) || new[] { i.ItemID, i.ItemID2, i.ItemID3 }.Any(id => id != null && id.StartsWith(filter.ItemID, StringComparison.OrdinalIgnoreCase)))
                && (string.IsNullOrEmpty(filter.Name) || new[] { i.Name, i.Description }.Any(n => n != null && n.IndexOf(filter.Name, StringComparison.OrdinalIgnoreCase) >= 0))
                && (string.IsNullOrEmpty(filter.Manufacturer) || (i.Manufacturer ?? "").IndexOf(filter.Manufacturer, StringComparison.OrdinalIgnoreCase) >= 0)
                && (string.IsNullOrEmpty(filter.DepartmentID) || i.DepartmentID == filter.DepartmentID)
                && (string.IsNullOrEmpty(filter.CategoryID) || i.CategoryID == filter.CategoryID)
                && (string.IsNullOrEmpty(filter.VendorID) || new[] { i.VendorID, i.VendorID2, i.VendorID3 }.Contains(filter.VendorID))
                && (!filter.ShowOnlyActive || i.Active));
            Func<Item, object> key = sort == ItemSortOptions.Name ? i => i.Name
                : sort == ItemSortOptions.DepartmentID ? i => i.DepartmentID
                : sort == ItemSortOptions.CategoryID ? i => i.CategoryID
                : sort == ItemSortOptions.VendorID ? i => i.VendorID
                : sort == ItemSortOptions.Manufacturer ? i => i.Manufacturer
                : sort == ItemSortOptions.Price ? i => i.Price
                : (Func<Item, object>)(i => i.ItemID);
            List<Item> sorted = (ascending ? found.OrderBy(key) : found.OrderByDescending(key)).ToList();
            totalRows = sorted.Count;
            message = "OK";
            return sorted.Skip(startRow).Take(pageSize).Select(Wire.Copy).ToList();
        }

        public List<ItemStoreInformation> GetItemInformation(out string message, string itemId)
        {
            message = "OK";
            return data.ItemStoreInformations.Where(s => s.ItemID == itemId).Select(Wire.Copy).ToList();
        }

        public List<Store> GetStores(out string message)
        {
            message = "OK";
            return data.Stores.Select(Wire.Copy).ToList();
        }

        public List<Option> GetOptions(out string message)
        {
            message = "OK";
            return data.Options.Select(Wire.Copy).ToList();
        }

        public List<string> GetDepartmentIDs() => data.Departments.Select(d => d.DepartmentID).OrderBy(id => id).ToList();
        public List<string> GetCategoryIDs() => data.Categories.Select(c => c.CategoryID).OrderBy(id => id).ToList();
        public List<string> GetVendorIDs() => data.Vendors.Select(v => v.VendorID).OrderBy(id => id).ToList();
    }

    class StoreService : Services
    {
        public StoreService(Data data, string user) : base(data, user) { }

        public string GetServer(out string message)
        {
            message = "OK";
            return data.CorpAddress;
        }

        public bool SaveCorpAddress(out string message, string ip, string port)
        {
            data.CorpAddress = ip + ":" + port;
            message = "OK";
            return true;
        }

        public List<Option> GetOptions(out string message)
        {
            message = "OK";
            return data.StoreOptions.Select(Wire.Copy).ToList();
        }

        // Options are replaced by name.
        public bool SaveOptions(out string message, List<Option> options)
        {
            foreach (Option option in options)
                Put(data.StoreOptions, option, o => o.Name == option.Name, out message);
            message = "OK";
            return true;
        }

        public Category GetCategory(out string message, string categoryId) => Find(data.Categories, c => c.CategoryID == categoryId, out message);
        public Department GetDepartment(out string message, string departmentId) => Find(data.Departments, d => d.DepartmentID == departmentId, out message);

        // A transfer is kept under its source store and number (numbered 0, it gets its store's next
        // number); its items replace those saved before.
        public bool SaveStoreTransfer(out string message, StoreTransfer transfer)
        {
            if (transfer.StoreTransferID == 0)
                transfer.StoreTransferID = data.StoreTransfers.Where(t => t.Source == transfer.Source).Select(t => t.StoreTransferID).DefaultIfEmpty().Max() + 1;
            data.StoreTransferItems[transfer.Source + "/" + transfer.StoreTransferID] = transfer.StoreTransferItems.Select(Wire.Copy).ToList();
            message = "Saved transfer " + transfer.StoreTransferID;
            return Put(data.StoreTransfers, transfer, t => t.StoreTransferID == transfer.StoreTransferID && t.Source == transfer.Source, out string m);
        }

        // The transfers addressed to a store, with their items.
        public List<StoreTransfer> GetStoreTransfers(out string message, string storeId)
        {
            message = "OK";
            return data.StoreTransfers.Where(t => t.Destination == storeId).Select(t =>
            {
                StoreTransfer transfer = Wire.Copy(t);
                data.StoreTransferItems[t.Source + "/" + t.StoreTransferID].ForEach(i => transfer.StoreTransferItems.Add(Wire.Copy(i)));
                return transfer;
            }).ToList();
        }

        // A task (numbered by its source store) replaces its assignments saved before.
        public bool SaveTask(out string message, Task task)
        {
            data.AssignedTasks.RemoveAll(a => a.TaskID == task.TaskID && a.Source == task.Source);
            data.AssignedTasks.AddRange(task.AssignedTasks.Select(Wire.Copy));
            message = "Saved task " + task.TaskID;
            return Put(data.Tasks, task, t => t.TaskID == task.TaskID && t.Source == task.Source, out string m);
        }

        public bool UpdateTaskStatus(out string message, AssignedTask assignedTask)
        {
            AssignedTask saved = data.AssignedTasks.FirstOrDefault(a => a.TaskID == assignedTask.TaskID && a.Source == assignedTask.Source && a.Destination == assignedTask.Destination);
            message = saved == null ? "Not Found" : "OK";
            if (saved == null)
                return false;
            saved.Status = assignedTask.Status;
            saved.Message = assignedTask.Message;
            return true;
        }

        // How many orders came in since the last time this was asked.
        public int NewOrdersReceived(out string message)
        {
            List<int> arrived = data.Orders.Select(o => o.OrderID).Except(data.OrdersReported).ToList();
            data.OrdersReported.AddRange(arrived);
            message = "OK";
            return arrived.Count;
        }

        public Order GetOrder(out string message, int orderId) => Find(data.Orders, o => o.OrderID == orderId, out message);

        public List<Order> GetOrders(out string message, out int totalRows, OrderFilter filter, int startRow, int pageSize)
        {
            totalRows = data.Orders.Count;
            message = "OK";
            return data.Orders.OrderBy(o => o.OrderID).Skip(startRow).Take(pageSize).Select(Wire.Copy).ToList();
        }
    }
}
