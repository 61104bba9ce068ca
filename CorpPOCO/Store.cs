/*
 * Represents a store with a StoreID, a Description and two child collections, ItemMinMaxes and
 * ItemStoreInformations. Each collection is created on first read, with its CollectionChanged
 * event wired to a handler. On add, the handler points the child's Store at this store. On remove,
 * it clears that reference, so the children's own fixups then copy StoreID and keep both ends in
 * step. Changing StoreID here is not pushed to existing children.
 */
using System.ComponentModel;
using POCO;
using System.Collections.Specialized;

namespace CorpPOCO
{
    public class Store : StateTracker
    {
    
        #region Fields
    
        private string _storeID;
    
        private FixupCollection<ItemMinMax> _itemMinMaxes;
		private FixupCollection<ItemStoreInformation> _itemStoreInformations;
        #endregion
    
        #region FK
		
		/// <summary>
		/// Unlike StoreTransfer and StoreTransferGroup, this setter does not walk the child
		/// collections, so children keep their old StoreID.
		/// </summary>
		public string StoreID
		{
			get { return _storeID; }
			set
			{
				if (_storeID != value)
				{																				
					_storeID = value;
				}
			}
		}
		#endregion
		
		#region Properties
    
		public string Description { get; set; }
		/// <summary>
		/// Reading the property never returns null: the collection is built and hooked to
		/// FixupItemMinMaxes on first access.
		/// </summary>
		public FixupCollection<ItemMinMax> ItemMinMaxes
		{
			get
			{
				if (_itemMinMaxes == null)
				{
					_itemMinMaxes = new FixupCollection<ItemMinMax>();
					_itemMinMaxes.CollectionChanged += FixupItemMinMaxes;
				}
				return _itemMinMaxes;
			}
			// The handler is unhooked from the old collection before the swap, so edits to a
			// collection that was replaced no longer relink children to this store. Assigning null
			// leaves the field null until the next read builds a fresh collection.
			set
			{
				if (!ReferenceEquals(_itemMinMaxes, value))
				{
					if (_itemMinMaxes != null)
					{
						_itemMinMaxes.CollectionChanged -= FixupItemMinMaxes;
					}
					_itemMinMaxes = value;
					if (_itemMinMaxes != null)
					{
						_itemMinMaxes.CollectionChanged += FixupItemMinMaxes;
					}
				}
			}
		}
		public FixupCollection<ItemStoreInformation> ItemStoreInformations
		{
			get
			{
				if (_itemStoreInformations == null)
				{
					_itemStoreInformations = new FixupCollection<ItemStoreInformation>();
					_itemStoreInformations.CollectionChanged += FixupItemStoreInformations;
				}
				return _itemStoreInformations;
			}
			set
			{
				if (!ReferenceEquals(_itemStoreInformations, value))
				{
					if (_itemStoreInformations != null)
					{
						_itemStoreInformations.CollectionChanged -= FixupItemStoreInformations;
					}
					_itemStoreInformations = value;
					if (_itemStoreInformations != null)
					{
						_itemStoreInformations.CollectionChanged += FixupItemStoreInformations;
					}
				}
			}
		}

		#endregion

		#region Association Fixup
		/// <summary>
		/// Adding a row assigns its Store, and that row's fixup then sees itself already in the
		/// collection and only syncs StoreID. On removal, Store is cleared only while it still
		/// refers to this store. A row that is moving to another store is therefore not detached
		/// from its new parent.
		/// </summary>
		private void FixupItemMinMaxes(object sender, NotifyCollectionChangedEventArgs e)
		{
		    if (e.NewItems != null)
			{
			    foreach (ItemMinMax item in e.NewItems)
				{
			        item.Store = this;
			    }
			}
		    if (e.OldItems != null)
		    {
		        foreach (ItemMinMax item in e.OldItems)
				{
		            if (ReferenceEquals(item.Store, this))
		            {
		                item.Store = null;
		            }
		        }
		    }
		}
		/// <summary>
		/// Same handling as FixupItemMinMaxes, applied to ItemStoreInformation children.
		/// </summary>
		private void FixupItemStoreInformations(object sender, NotifyCollectionChangedEventArgs e)
		{
		    if (e.NewItems != null)
			{
			    foreach (ItemStoreInformation item in e.NewItems)
				{
			        item.Store = this;
			    }
			}
		    if (e.OldItems != null)
		    {
		        foreach (ItemStoreInformation item in e.OldItems)
				{
		            if (ReferenceEquals(item.Store, this))
		            {
		                item.Store = null;
		            }
		        }
		    }
		}

		#endregion
    }
}
