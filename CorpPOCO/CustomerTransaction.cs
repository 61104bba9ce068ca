/*
 * A dated, typed amount for a Customer, with an optional InvoiceID, linked by CustomerID.
 * Assigning Customer removes this entry from the old Customer's CustomerTransactions, adds it to
 * the new one's and copies its CustomerID. A Customer's own CustomerID setter also writes down to
 * each of these entries.
 */
using System;
using POCO;
namespace CorpPOCO
{
    		public class CustomerTransaction : StateTracker
		{
            #region Primitive Properties
            public int TransactionID { get; set; }

            public string StoreID { get; set; }

            private string _customerID;
            public string CustomerID
            {
                get { return _customerID; }
                set
                {
                    // Called both by outside code and by the Customer's cascade. In the cascade
                    // the Customer already has the new id, so the comparison is equal and the link
                    // survives.
                    if (_customerID != value)
                    {
                        if (Customer != null && Customer.CustomerID != value)
                        {
                            Customer = null;
                        }
                        _customerID = value;
                    }
                }
            }

            public DateTime Date { get; set; }

            public string Type { get; set; }

            public decimal Amount { get; set; }

            public int? InvoiceID { get; set; }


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
            /// Setting Customer to null only removes this entry from the old collection; CustomerID
            /// keeps its last value.
            /// </summary>
            private void FixupCustomer(Customer previousValue)
            {
                if (previousValue != null && previousValue.CustomerTransactions.Contains(this))
                {
                    previousValue.CustomerTransactions.Remove(this);
                }

                if (Customer != null)
                {
                    // The Contains check stops a second Add when the Customer's collection handler
                    // started this call, because the entry is already in the collection by then.
                    if (!Customer.CustomerTransactions.Contains(this))
                    {
                        Customer.CustomerTransactions.Add(this);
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
