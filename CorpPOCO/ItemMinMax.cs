/*
 * Ties one Item to one Store and holds the decimal values NewMin, NewMax, UsedMin and UsedMax for
 * that pair. Each side is kept twice, as a string key and as an object reference. The key setters
 * drop a reference whose ID no longer matches. The reference setters run a fixup that moves this
 * row between the parents' ItemMinMaxes collections and copies the parent's ID into the key.
 * Setting a reference to null leaves its key as it was.
 */
using System;
using System.Collections.Generic;
using POCO;
using System.Linq;

namespace CorpPOCO
{
    public class ItemMinMax : StateTracker
    {
        #region Fields
    
        private string _storeID;
        private string _itemID;
        private Item _item;
        private Store _store;
    
        #endregion
    
        #region FK
		
		/// <summary>
		/// A new key that differs from the linked Store's StoreID first sets Store to null, which
		/// through FixupStore takes this row out of that store's collection. A key equal to the
		/// linked store's ID keeps the link, so FixupStore can call this setter without undoing its
		/// own work.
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
		/// Same rule as StoreID, applied to the Item reference and its ItemID.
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
    
		public decimal NewMin { get; set; }
		public decimal NewMax { get; set; }
		public decimal UsedMin { get; set; }
		public decimal UsedMax { get; set; }

		#endregion

		#region Associations

		/// <summary>
		/// The backing field is assigned before FixupItem runs, so the fixup reads the new parent
		/// through Item and gets the old one as its argument.
		/// </summary>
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
		/// The Contains checks stop a duplicate add and a removal when the row is absent. The key
		/// is copied last, when the parent's ItemID already matches the reference, so the ItemID
		/// setter keeps the link.
		/// </summary>
		private void FixupItem(Item previousValue)
		{
		    if (previousValue != null && previousValue.ItemMinMaxes.Contains(this))
		    {
		        previousValue.ItemMinMaxes.Remove(this);
		    }

		    if (Item != null)
		    {
		        if (!Item.ItemMinMaxes.Contains(this))
		        {
		            Item.ItemMinMaxes.Add(this);
		        }
		        if (ItemID != Item.ItemID)
		        {
		            ItemID = Item.ItemID;
		        }
		    }
		}
		
		/// <summary>
		/// Example: moving this row from store A to store B removes it from A.ItemMinMaxes. A's
		/// handler then sees Store already set to B and leaves it alone. Adding the row to
		/// B.ItemMinMaxes makes B's handler assign Store = B, which ReferenceEquals turns into a
		/// no-op. Finally StoreID is copied from B.
		/// </summary>
		private void FixupStore(Store previousValue)
		{
		    if (previousValue != null && previousValue.ItemMinMaxes.Contains(this))
		    {
		        previousValue.ItemMinMaxes.Remove(this);
		    }

		    if (Store != null)
		    {
		        if (!Store.ItemMinMaxes.Contains(this))
		        {
		            Store.ItemMinMaxes.Add(this);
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
