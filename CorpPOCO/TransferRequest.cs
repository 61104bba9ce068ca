/*
 * Keeps a transfer request and its two child collections, StoreTransferAssociations and
 * TransferRequestItems, consistent in both directions. Changing TransferRequestID or
 * LocationCreated pushes the new value down to every child. Adding an object to either collection
 * points its TransferRequest back at this request, and removing one clears that reference. Each
 * collection is created on first read with its change handler already attached.
 */
using System.Collections.Specialized;

namespace CorpPOCO {
    public class TransferRequest : POCO.StateTracker
    {
        private int _transferRequestID;
        public int TransferRequestID
        {
            get
            {
                return _transferRequestID;
            }
            set
            {
                // Assigning an equal value returns early, so the children are not walked. The
                // field is stored before the loops because a TransferRequestItem compares its new
                // ID with this request's ID. Since the two now match, the item stays attached
                // instead of detaching itself.
                if (_transferRequestID != value)
                {
                    _transferRequestID = value;
    
                    // Both collection getters build empty collections on first read, so for a new
                    // request these loops run over nothing rather than hitting null.
                    foreach (StoreTransferAssociation item in StoreTransferAssociations)
                        item.TransferRequestID = value;
    
                    foreach (TransferRequestItem item in TransferRequestItems)
                        item.TransferRequestID = value;
                }
            }
        }

        private string _locationCreated;
        public string LocationCreated
        {
            get
            {
                return _locationCreated;
            }
            set
            {
                if (_locationCreated != value)
                {
                    // The new location is stored first for the same reason as in the ID setter.
                    // Each TransferRequestItem drops its link when its LocationCreated differs
                    // from this request's, and here the values are already equal.
                    _locationCreated = value;
    
                    foreach (StoreTransferAssociation item in StoreTransferAssociations)
                        item.TransferRequestLocation = value;
    
                    foreach (TransferRequestItem item in TransferRequestItems)
                        item.LocationCreated = value;
                }
            }
        }

        public System.DateTime? DateCompleted { get; set; }

        public System.DateTime? DateFilled { get; set; }

        private FixupCollection<StoreTransferAssociation> _storeTransferAssociations;
        public FixupCollection<StoreTransferAssociation> StoreTransferAssociations
        {
            get
            {
                // The handler is attached once, when the collection is made, so every later add or
                // remove through it updates back-references.
                if (_storeTransferAssociations == null)
                {
                    _storeTransferAssociations = new FixupCollection<StoreTransferAssociation>();
                    _storeTransferAssociations.CollectionChanged += FixupStoreTransferAssociations;
                }
                return _storeTransferAssociations;
            }
            set
            {
                // Replacing the collection only moves the handler from the old instance to the new
                // one. Objects already in either collection keep their back-references as they
                // are. Assigning null is accepted, and the next read then builds a fresh empty
                // collection.
                if (!ReferenceEquals(_storeTransferAssociations, value))
                {
                    if (_storeTransferAssociations != null)
                    {
                        _storeTransferAssociations.CollectionChanged -= FixupStoreTransferAssociations;
                    }
                    _storeTransferAssociations = value;
                    if (value != null)
                    {
                        value.CollectionChanged += FixupStoreTransferAssociations;
                    }
                }
            }
        }

        private FixupCollection<TransferRequestItem> _transferRequestItems;
        public FixupCollection<TransferRequestItem> TransferRequestItems
        {
            get
            {
                if (_transferRequestItems == null)
                {
                    _transferRequestItems = new FixupCollection<TransferRequestItem>();
                    _transferRequestItems.CollectionChanged += FixupTransferRequestItems;
                }
                return _transferRequestItems;
            }
            set
            {
                if (!ReferenceEquals(_transferRequestItems, value))
                {
                    if (_transferRequestItems != null)
                    {
                        _transferRequestItems.CollectionChanged -= FixupTransferRequestItems;
                    }
                    _transferRequestItems = value;
                    if (value != null)
                    {
                        value.CollectionChanged += FixupTransferRequestItems;
                    }
                }
            }
        }

        private void FixupStoreTransferAssociations(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Added associations are pointed at this request. Removed ones are cleared only if
            // they still point here, so an association already given to another request is not
            // detached from it.
            if (e.NewItems != null)
            {
                foreach (object item in e.NewItems)
                {
                    ((StoreTransferAssociation)item).TransferRequest = this;
                }
            }

            if (e.OldItems != null)
            {
                foreach (StoreTransferAssociation item in e.OldItems)
                {
                    if (ReferenceEquals(item.TransferRequest, this))
                    {
                        item.TransferRequest = null;
                    }
                }
            }
        }

        private void FixupTransferRequestItems(object sender, NotifyCollectionChangedEventArgs e)
        {
            // TransferRequestItem's own TransferRequest setter also adds the item to this
            // collection when it is absent, so the link can be made from either side.
            if (e.NewItems != null)
            {
                foreach (object item in e.NewItems)
                {
                    ((TransferRequestItem)item).TransferRequest = this;
                }
            }

            if (e.OldItems != null)
            {
                foreach (TransferRequestItem item in e.OldItems)
                {
                    if (ReferenceEquals(item.TransferRequest, this))
                    {
                        item.TransferRequest = null;
                    }
                }
            }
        }

    }

}
