/*
 * A gift card with its store, creation date and balance, owning its GiftCardTransactions. Adding a
 * transaction to that collection points it here, and removing one clears the pointer if it still
 * points here. Changing GiftCardID writes the new id to every transaction, which keeps its link
 * because the card already carries the id. Balance is a stored value, and nothing in this code
 * adjusts it from the transactions.
 */
using System;
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{
    		public class GiftCard : StateTracker
		{
            #region Primitive Properties
            private string _giftCardID;
            public string GiftCardID
            {
                get { return _giftCardID; }
                set
                {
                    // Example: for a card "G1" with two transactions set to "G2", the card stores
                    // "G2" first. Each transaction's setter then compares "G2" to
                    // GiftCard.GiftCardID, finds them equal, and stores the id without detaching.
                    if (_giftCardID != value)
                    {
                        _giftCardID = value;
                        foreach (var item in GiftCardTransactions)
                        {
                            item.GiftCardID = value;
                        }
                    }
                }
            }

            public string StoreID { get; set; }

            public DateTime DateCreated { get; set; }

            public decimal Balance { get; set; }

            #endregion

            #region Navigation Properties
            private FixupCollection<GiftCardTransaction> _giftCardTransactions;
            public FixupCollection<GiftCardTransaction> GiftCardTransactions
            {
                get
                {
                    if (_giftCardTransactions == null)
                    {
                        // Lazy creation means every read returns a collection with the fixup
                        // handler attached once, even after null was assigned.
                        var newCollection = new FixupCollection<GiftCardTransaction>();
                        newCollection.CollectionChanged += FixupGiftCardTransactions;
                        _giftCardTransactions = newCollection;
                    }
                    return _giftCardTransactions;
                }
                set
                {
                    // Moving to another collection rewires only the handler; transactions already
                    // in it keep whatever GiftCard they had.
                    if (!ReferenceEquals(_giftCardTransactions, value))
                    {
                        var previousValue = _giftCardTransactions;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupGiftCardTransactions;
                        }
                        _giftCardTransactions = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupGiftCardTransactions;
                        }
                    }
                }
            }
            #endregion

            #region Association Fixup
            private void FixupGiftCardTransactions(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (GiftCardTransaction item in e.NewItems)
                    {
                        item.GiftCard = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (GiftCardTransaction item in e.OldItems)
                    {
                        // A transaction already moved to another card keeps that card.
                        if (ReferenceEquals(item.GiftCard, this))
                        {
                            item.GiftCard = null;
                        }
                    }
                }
            }
            #endregion

        }
}
