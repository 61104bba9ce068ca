/*
 * Ties one Item to one Store and holds the decimal values NewQuantity, NewCost, UsedQuantity and
 * UsedCost for that pair. Its linking logic mirrors ItemMinMax's, but it works through the
 * parents' ItemStoreInformations collections. Each string key drops its object reference when the
 * two disagree. Each reference setter moves the row between parent collections and copies the
 * parent's ID back into the key. Nulling a reference does not clear its key.
 */
using System;
using System.Collections.Generic;
using POCO;
using System.Linq;

namespace CorpPOCO
{
    public class ItemStoreInformation : StateTracker
    {
        #region Fields
    
        private string _storeID;
        private string _itemID;
        private Item _item;
        private Store _store;
    
        #endregion
    
        #region FK
		
		/// <summary>
		/// Only a mismatch with the linked Store's StoreID breaks the link. That order lets
		/// FixupStore assign the store's own ID here without the Store reference being dropped
		/// again.
		/// </summary>
		public string StoreID
		{
			get { return _storeID; }
			set
			{
				if (_storeID != value)
				{
					if (Store != null && Store.StoreID != value)
					{
						Store = null;
					}																
					_storeID = value;
				}
			}
		}
		
		/// <summary>
		/// ItemID follows the same rule against the linked Item's ItemID.
		/// </summary>
		public string ItemID
		{
			get { return _itemID; }
			set
			{
				if (_itemID != value)
				{
					if (Item != null && Item.ItemID != value)
					{
						Item = null;
					}																
					_itemID = value;
				}
			}
		}
		#endregion
		
		#region Properties
    
		public decimal NewQuantity { get; set; }
		public decimal NewCost { get; set; }
		public decimal UsedQuantity { get; set; }
		public decimal UsedCost { get; set; }

		#endregion

		#region Associations

		public Item Item
		{
		    get { return _item; }
		    set
		    {
		        if (!ReferenceEquals(_item, value))
		        {
		            var previousValue = _item;
		            _item = value;
		            FixupItem(previousValue);
		        }
		    }
		}
		
		public Store Store
		{
		    get { return _store; }
		    set
		    {
		        if (!ReferenceEquals(_store, value))
		        {
		            var previousValue = _store;
		            _store = value;
		            FixupStore(previousValue);
		        }
		    }
		}

		#endregion
		#region Association Fixup

		/// <summary>
		/// The row is first removed from the old Item's collection and then added to the new one,
		/// but only if it is not already there, since the setter may be re-entered from the parent
		/// side. The key is synced last.
		/// </summary>
		private void FixupItem(Item previousValue)
		{
		    if (previousValue != null && previousValue.ItemStoreInformations.Contains(this))
		    {
		        previousValue.ItemStoreInformations.Remove(this);
		    }

		    if (Item != null)
		    {
		        if (!Item.ItemStoreInformations.Contains(this))
		        {
		            Item.ItemStoreInformations.Add(this);
		        }
		        if (ItemID != Item.ItemID)
		        {
		            ItemID = Item.ItemID;
		        }
		    }
		}
		
		/// <summary>
		/// With a null Store, the previous store loses this row and nothing else changes, so
		/// StoreID keeps its old value.
		/// </summary>
		private void FixupStore(Store previousValue)
		{
		    if (previousValue != null && previousValue.ItemStoreInformations.Contains(this))
		    {
		        previousValue.ItemStoreInformations.Remove(this);
		    }

		    if (Store != null)
		    {
		        if (!Store.ItemStoreInformations.Contains(this))
		        {
		            Store.ItemStoreInformations.Add(this);
		        }
		        if (StoreID != Store.StoreID)
		        {
		            StoreID = Store.StoreID;
		        }
		    }
		}

		#endregion
    }
}
