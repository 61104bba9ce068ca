using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// Holds one customer (a Customer row) by number and name.
    /// </summary>
    public class CustomerWrapper
    {
        public string CustomerID;
        public string FirstName;
        public string LastName;

        public CustomerWrapper()
        {
        }

        /// <summary>
        /// Loads the customer with this number; an unknown number leaves the names null.
        /// </summary>
        public CustomerWrapper(string CustomerID)
        {
            this.CustomerID = CustomerID;
            var c = EntityUtility.getEntities().Customers.FirstOrDefault(z => z.CustNum == CustomerID);
            if (c != null)
            {
                FirstName = c.First_Name;
                LastName = c.Last_Name;
            }
        }
    }
}
