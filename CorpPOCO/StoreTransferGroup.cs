/*
 * Represents a group with a Source, an optional DateCompleted and a collection of
 * StoreTransferAssociation rows. A new StoreTransferGroupID is pushed to every row. The collection
 * handler points added rows at this group and detaches removed rows that still point here. The
 * rows' own fixups then sync their nullable group keys.
 */
using System;
using POCO;
using System.Collections.Specialized;

namespace CorpPOCO
{
    public class StoreTransferGroup : StateTracker
    {
    
        #region Fields
    
        private int _storeTransferGroupID;
    
        private FixupCollection<StoreTransferAssociation> _storeTransferAssociations;
        #endregion
    
        #region FK
		
		/// <summary>
		/// The field changes before the loop, so each association's key setter sees its linked
		/// group already carrying the new ID and keeps the reference.
		/// </summary>
		public int StoreTransferGroupID
		{
			get { return _storeTransferGroupID; }
			set
			{
				if (_storeTransferGroupID != value)
				{																				
					_storeTransferGroupID = value;
					foreach (StoreTransferAssociation item in StoreTransferAssociations)
					{
					    item.StoreTransferGroupID = value;
					}
				}
			}
		}
		#endregion
		
		#region Properties
    
		public string Source { get; set; }
		public DateTime? DateCompleted { get; set; }
		public FixupCollection<StoreTransferAssociation> StoreTransferAssociations
		{
			get
			{
				if (_storeTransferAssociations == null)
				{
					_storeTransferAssociations = new FixupCollection<StoreTransferAssociation>();
					_storeTransferAssociations.CollectionChanged += FixupStoreTransferAssociations;
				}
				return _storeTransferAssociations;
			}
			set
			{
				if (!ReferenceEquals(_storeTransferAssociations, value))
				{
					if (_storeTransferAssociations != null)
					{
						_storeTransferAssociations.CollectionChanged -= FixupStoreTransferAssociations;
					}
					_storeTransferAssociations = value;
					if (_storeTransferAssociations != null)
					{
						_storeTransferAssociations.CollectionChanged += FixupStoreTransferAssociations;
					}
				}
			}
		}

		#endregion

		#region Association Fixup
		/// <summary>
		/// Assigning StoreTransferGroup on an added row makes that row's fixup check Contains, so
		/// it does not add itself a second time, and copy this group's ID into
		/// StoreTransferGroupID. Removed rows are detached only if they still refer to this group,
		/// which also sets their group key to null.
		/// </summary>
		private void FixupStoreTransferAssociations(object sender, NotifyCollectionChangedEventArgs e)
		{
		    if (e.NewItems != null)
			{
			    foreach (StoreTransferAssociation item in e.NewItems)
				{
			        item.StoreTransferGroup = this;
			    }
			}
		    if (e.OldItems != null)
		    {
		        foreach (StoreTransferAssociation item in e.OldItems)
				{
		            if (ReferenceEquals(item.StoreTransferGroup, this))
		            {
		                item.StoreTransferGroup = null;
		            }
		        }
		    }
		}

		#endregion
    }
}
