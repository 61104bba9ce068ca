/*
 * A run record with a start date and an optional completion date that owns a collection of
 * StoreTransferAssociation entries. The collection's change handler points each added entry's
 * InventoryBalance here and clears it on removal if it still points here. Changing
 * InventoryBalanceID writes the new value into each entry's InventoryBalanceID.
 */
using System;
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{
    		public class InventoryBalance : StateTracker
		{
            #region Primitive Properties
            private int _inventoryBalanceID;
            public int InventoryBalanceID
            {
                get { return _inventoryBalanceID; }
                set
                {
                    // An int key starts at 0, so assigning 0 to a new instance changes nothing and
                    // touches no entries. Any other value is stored first and then copied to each
                    // entry; reading StoreTransferAssociations here creates an empty collection if
                    // there was none.
                    if (_inventoryBalanceID != value)
                    {
                        _inventoryBalanceID = value;
                        foreach (var item in StoreTransferAssociations)
                        {
                            item.InventoryBalanceID = value;
                        }
                    }
                }
            }

            public DateTime DateRun { get; set; }

            /// <summary>
            /// Null when no completion date is set. DateRun is non-nullable and defaults to
            /// DateTime.MinValue.
            /// </summary>
            public DateTime? DateCompleted { get; set; }

            #endregion

            #region Navigation Properties
            private FixupCollection<StoreTransferAssociation> _storeTransferAssociations;
            public FixupCollection<StoreTransferAssociation> StoreTransferAssociations
            {
                get
                {
                    if (_storeTransferAssociations == null)
                    {
                        var newCollection = new FixupCollection<StoreTransferAssociation>();
                        newCollection.CollectionChanged += FixupStoreTransferAssociations;
                        _storeTransferAssociations = newCollection;
                    }
                    return _storeTransferAssociations;
                }
                set
                {
                    // Replacing the collection rewires the handler but raises no event for entries
                    // already in either collection, so their InventoryBalance is unchanged.
                    if (!ReferenceEquals(_storeTransferAssociations, value))
                    {
                        var previousValue = _storeTransferAssociations;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupStoreTransferAssociations;
                        }
                        _storeTransferAssociations = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupStoreTransferAssociations;
                        }
                    }
                }
            }
            #endregion

            #region Association Fixup
            /// <summary>
            /// Removals from Clear arrive one item per event because FixupCollection removes items
            /// singly. A plain reset event would carry no OldItems and skip the removal loop.
            /// </summary>
            private void FixupStoreTransferAssociations(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (StoreTransferAssociation item in e.NewItems)
                    {
                        item.InventoryBalance = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (StoreTransferAssociation item in e.OldItems)
                    {
                        // An entry that already points at a different balance is left pointing
                        // there.
                        if (ReferenceEquals(item.InventoryBalance, this))
                        {
                            item.InventoryBalance = null;
                        }
                    }
                }
            }
            #endregion

        }
}
