/*
 * Represents a transfer with Source and Destination strings and three optional dates. It holds a
 * one-to-one link to a StoreTransferAssociation and a collection of StoreTransferItem rows.
 * Changing StoreTransferID is pushed to every item. The collection handler and the association
 * fixup keep each back-reference pointing at this transfer.
 */
using System;
using POCO;
using System.Collections.Specialized;

namespace CorpPOCO
{
    public class StoreTransfer : StateTracker
    {
    
        #region Fields
    
        private int _storeTransferID;
        private StoreTransferAssociation _storeTransferAssociation;
        private FixupCollection<StoreTransferItem> _storeTransferItems;
    
        #endregion
    
        #region FK
		
		/// <summary>
		/// The field is written before the loop, so each item's setter finds its StoreTransfer
		/// already carrying the new ID and keeps the link. Writing the field after the loop would
		/// null every item's StoreTransfer. The loop reads StoreTransferItems, which creates an
		/// empty collection if none exists.
		/// </summary>
		public int StoreTransferID
		{
			get { return _storeTransferID; }
			set
			{
				if (_storeTransferID != value)
				{																				
					_storeTransferID = value;
					foreach (StoreTransferItem item in StoreTransferItems)
					{
					    item.StoreTransferID = value;
					}
				}
			}
		}
		#endregion
		
		#region Properties
    
		public string Source { get; set; }
		public string Destination { get; set; }
		public DateTime? DateCompleted { get; set; }
		public DateTime? DateFilled { get; set; }
		public DateTime? DateReceived { get; set; }

		#endregion

		#region Associations

		/// <summary>
		/// Assigning an association makes that association point back here. Its own fixup then
		/// copies StoreTransferID from this transfer.
		/// </summary>
		public StoreTransferAssociation StoreTransferAssociation
		{
		    get { return _storeTransferAssociation; }
		    set
		    {
		        if (!ReferenceEquals(_storeTransferAssociation, value))
		        {
		            var previousValue = _storeTransferAssociation;
		            _storeTransferAssociation = value;
		            FixupStoreTransferAssociation(previousValue);
		        }
		    }
		}
		
		public FixupCollection<StoreTransferItem> StoreTransferItems
		{
			get
			{
				if (_storeTransferItems == null)
				{
					_storeTransferItems = new FixupCollection<StoreTransferItem>();
					_storeTransferItems.CollectionChanged += FixupStoreTransferItems;
				}
				return _storeTransferItems;
			}
			set
			{
				if (!ReferenceEquals(_storeTransferItems, value))
				{
					if (_storeTransferItems != null)
					{
						_storeTransferItems.CollectionChanged -= FixupStoreTransferItems;
					}
					_storeTransferItems = value;
					if (_storeTransferItems != null)
					{
						_storeTransferItems.CollectionChanged += FixupStoreTransferItems;
					}
				}
			}
		}

		#endregion
		#region Association Fixup

		/// <summary>
		/// The old association is cleared only if it still points at this transfer. Setting the new
		/// one's StoreTransfer runs that object's fixup, which assigns this property the same
		/// reference and stops there through ReferenceEquals.
		/// </summary>
		private void FixupStoreTransferAssociation(StoreTransferAssociation previousValue)
		{
		    if (previousValue != null && ReferenceEquals(previousValue.StoreTransfer, this))
		    {
		        previousValue.StoreTransfer = null;
		    }

		    if (StoreTransferAssociation != null)
		    {
		        StoreTransferAssociation.StoreTransfer = this;
		    }
		}
		
		/// <summary>
		/// Added items get StoreTransfer = this, which also copies StoreTransferID. Removed items
		/// are detached only if they still refer to this transfer.
		/// </summary>
		private void FixupStoreTransferItems(object sender, NotifyCollectionChangedEventArgs e)
		{
		    if (e.NewItems != null)
			{
			    foreach (StoreTransferItem item in e.NewItems)
				{
			        item.StoreTransfer = this;
			    }
			}
		    if (e.OldItems != null)
		    {
		        foreach (StoreTransferItem item in e.OldItems)
				{
		            if (ReferenceEquals(item.StoreTransfer, this))
		            {
		                item.StoreTransfer = null;
		            }
		        }
		    }
		}

		#endregion
    }
}
