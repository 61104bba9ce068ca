/*
 * A customer record holding account, billing, shipping and contact fields, and owning two child
 * collections, CustomerSpendings and CustomerTransactions. Each collection keeps its members'
 * Customer reference pointing back here: adding a member sets it, and removing one clears it if it
 * still points here. Changing CustomerID rewrites the CustomerID of every CustomerTransaction.
 * That setter does not touch CustomerSpendings entries.
 */
using System;
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{
    		public class Customer : StateTracker
		{
            #region Primitive Properties
            private string _customerID;
            public string CustomerID
            {
                get { return _customerID; }
                set
                {
                    // The new id is stored before the loop, so each CustomerTransaction's
                    // CustomerID setter sees a linked Customer whose id already equals the value
                    // and keeps the link. In the opposite order each transaction would drop its
                    // Customer and leave CustomerTransactions while the loop enumerates it.
                    if (_customerID != value)
                    {
                        _customerID = value;
                        // Reading the property creates the collection if needed, so on a fresh
                        // customer this loop runs over zero transactions.
                        foreach (var item in CustomerTransactions)
                        {
                            item.CustomerID = value;
                        }
                    }
                }
            }

            public string FirstName { get; set; }

            public string LastName { get; set; }

            public string Company { get; set; }

            public string DiscountLevel { get; set; }

            public decimal DiscountPercent { get; set; }

            public bool AccountActive { get; set; }

            /// <summary>
            /// Nullable, so null marks an unset value. The non-nullable DateCreated below defaults
            /// to DateTime.MinValue when never set.
            /// </summary>
            public DateTime? DateOpened { get; set; }

            /// <summary>
            /// Balance and CreditLimit are nullable decimals, so a missing amount is null rather
            /// than zero.
            /// </summary>
            public decimal? Balance { get; set; }

            public decimal? CreditLimit { get; set; }

            public bool TaxExempt { get; set; }

            public string LocationCreated { get; set; }

            public DateTime DateCreated { get; set; }

            public string Address1 { get; set; }

            public string Address2 { get; set; }

            public string City { get; set; }

            public string State { get; set; }

            public string Zip { get; set; }

            public string ShippingFirstName { get; set; }

            public string ShippingLastName { get; set; }

            public string ShippingCompany { get; set; }

            public string ShippingAddress1 { get; set; }

            public string ShippingAddress2 { get; set; }

            public string ShippingCity { get; set; }

            public string ShippingState { get; set; }

            public string ShippingZip { get; set; }

            public string Phone1 { get; set; }

            public string Phone2 { get; set; }

            public string Phone3 { get; set; }

            public string Fax { get; set; }

            public string Email1 { get; set; }

            public string Email2 { get; set; }

            public string Website { get; set; }

            public string Notes { get; set; }

            public bool Active { get; set; }

            public string DCItemID { get; set; }

            public string DCNumber { get; set; }

            public DateTime? DCExpDate { get; set; }


            #endregion

            #region Navigation Properties
            private FixupCollection<CustomerSpending> _customerSpendings;
            public FixupCollection<CustomerSpending> CustomerSpendings
            {
                // Built lazily with FixupCustomerSpendings attached, so every read returns a
                // collection whose adds and removes update the members' Customer.
                get
                {
                    if (_customerSpendings == null)
                    {
                        var newCollection = new FixupCollection<CustomerSpending>();
                        newCollection.CollectionChanged += FixupCustomerSpendings;
                        _customerSpendings = newCollection;
                    }
                    return _customerSpendings;
                }
                set
                {
                    // Swapping the collection moves the handler from the old collection to the new
                    // one. The old collection keeps its items, and items already in the new one
                    // raise no event here, so their Customer is left as it was.
                    if (!ReferenceEquals(_customerSpendings, value))
                    {
                        var previousValue = _customerSpendings;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupCustomerSpendings;
                        }
                        _customerSpendings = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupCustomerSpendings;
                        }
                    }
                }
            }
            private FixupCollection<CustomerTransaction> _customerTransactions;
            public FixupCollection<CustomerTransaction> CustomerTransactions
            {
                get
                {
                    if (_customerTransactions == null)
                    {
                        var newCollection = new FixupCollection<CustomerTransaction>();
                        newCollection.CollectionChanged += FixupCustomerTransactions;
                        _customerTransactions = newCollection;
                    }
                    return _customerTransactions;
                }
                set
                {
                    if (!ReferenceEquals(_customerTransactions, value))
                    {
                        var previousValue = _customerTransactions;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupCustomerTransactions;
                        }
                        _customerTransactions = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupCustomerTransactions;
                        }
                    }
                }
            }
            #endregion

            #region Association Fixup
            /// <summary>
            /// Adding a spending sets its Customer here. Its FixupCustomer then finds it already in
            /// CustomerSpendings and adds nothing more, which ends the round trip.
            /// </summary>
            private void FixupCustomerSpendings(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (CustomerSpending item in e.NewItems)
                    {
                        item.Customer = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (CustomerSpending item in e.OldItems)
                    {
                        // Only a member that still points here is cleared, so one already
                        // reassigned to another Customer keeps that link.
                        if (ReferenceEquals(item.Customer, this))
                        {
                            item.Customer = null;
                        }
                    }
                }
            }

            /// <summary>
            /// Same pattern as FixupCustomerSpendings, applied to the transactions collection.
            /// Removals through Clear arrive as single Remove events because FixupCollection clears
            /// item by item, so each member reaches the OldItems loop.
            /// </summary>
            private void FixupCustomerTransactions(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (CustomerTransaction item in e.NewItems)
                    {
                        item.Customer = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (CustomerTransaction item in e.OldItems)
                    {
                        if (ReferenceEquals(item.Customer, this))
                        {
                            item.Customer = null;
                        }
                    }
                }
            }
            #endregion

        }
}
