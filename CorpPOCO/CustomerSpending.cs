/*
 * A per-store spending amount tied to a Customer by CustomerID. The Customer reference, CustomerID
 * and the Customer's CustomerSpendings collection are kept consistent. Setting Customer moves this
 * entry between collections and copies the id, and setting a different CustomerID detaches a
 * linked Customer.
 */
using System;
using POCO;
namespace CorpPOCO
{
    		public class CustomerSpending : StateTracker
		{
            #region Primitive Properties

            public string StoreID { get; set; }

            private string _customerID;
            public string CustomerID
            {
                get { return _customerID; }
                set
                {
                    if (_customerID != value)
                    {
                        // A linked Customer with a different id is dropped before the new id is
                        // stored. When the new id equals the Customer's, as when FixupCustomer
                        // copies it, the link stays.
                        if (Customer != null && Customer.CustomerID != value)
                        {
                            Customer = null;
                        }
                        _customerID = value;
                    }
                }
            }

            public decimal Amount { get; set; }

            #endregion

            #region Navigation Properties

            private Customer _customer;
            public Customer Customer
            {
                get { return _customer; }
                set
                {
                    if (!ReferenceEquals(_customer, value))
                    {
                        var previousValue = _customer;
                        _customer = value;
                        FixupCustomer(previousValue);
                    }
                }
            }
            #endregion

            #region Association Fixup
            /// <summary>
            /// Runs after _customer already holds the new value, so previousValue is the only
            /// handle left on the old owner to remove this entry from.
            /// </summary>
            private void FixupCustomer(Customer previousValue)
            {
                if (previousValue != null && previousValue.CustomerSpendings.Contains(this))
                {
                    previousValue.CustomerSpendings.Remove(this);
                }

                if (Customer != null)
                {
                    // The Contains check skips the Add when this call came from the Customer's own
                    // collection handler, since the entry is already inserted by then.
                    if (!Customer.CustomerSpendings.Contains(this))
                    {
                        Customer.CustomerSpendings.Add(this);
                    }
                    if (CustomerID != Customer.CustomerID)
                    {
                        CustomerID = Customer.CustomerID;
                    }
                }
            }
            #endregion

        }
}
