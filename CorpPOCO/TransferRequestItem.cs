/*
 * Holds one line of a transfer request and keeps its link to the parent TransferRequest consistent
 * from the item's side. Assigning TransferRequest moves the item out of the previous request's
 * collection and into the new one, then copies that request's ID and location. Changing the ID or
 * location to a value that differs from the attached request's first drops the link.
 */
using System.Collections.Generic;

namespace CorpPOCO {
    public class TransferRequestItem : POCO.StateTracker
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
                if (_transferRequestID != value)
                {
                    // Example: an item attached to request 5 that is set to ID 7 finds 5 ≠ 7 and
                    // sets TransferRequest to null. That removes it from request 5's items, and
                    // only then is 7 stored.
                    if (TransferRequest != null && TransferRequest.TransferRequestID != value)
                    {
                        TransferRequest = null;
                    }
                    _transferRequestID = value;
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
                    if (TransferRequest != null && TransferRequest.LocationCreated != value)
                    {
                        TransferRequest = null;
                    }
                    _locationCreated = value;
                }
            }
        }

        public string ItemID { get; set; }

        public decimal NewQuantity { get; set; }

        public decimal UsedQuantity { get; set; }

        public decimal NewQuantityTransferred { get; set; }

        public decimal UsedQuantityTransferred { get; set; }

        private TransferRequest _transferRequest;
        public TransferRequest TransferRequest
        {
            get
            {
                return _transferRequest;
            }
            set
            {
                if (!ReferenceEquals(_transferRequest, value))
                {
                    var previousValue = _transferRequest;
                    // The field changes before the fixup runs. When the previous request's handler
                    // sees this item removed, the back-reference no longer points there, so the
                    // handler leaves it alone.
                    _transferRequest = value;
                    FixupTransferRequest(previousValue);
                }
            }
        }

        private void FixupTransferRequest(TransferRequest previousValue)
        {
            if (previousValue != null && previousValue.TransferRequestItems.Contains(this))
            {
                previousValue.TransferRequestItems.Remove(this);
            }

            if (TransferRequest != null)
            {
                if (!TransferRequest.TransferRequestItems.Contains(this))
                {
                    TransferRequest.TransferRequestItems.Add(this);
                }
                // Copying the key through the property setter does not detach the item, because
                // the new value equals the request's own.
                if (TransferRequestID != TransferRequest.TransferRequestID)
                {
                    TransferRequestID = TransferRequest.TransferRequestID;
                }
                if (LocationCreated != TransferRequest.LocationCreated)
                {
                    LocationCreated = TransferRequest.LocationCreated;
                }
            }
        }

    }

}
