/*
 * Joins a StoreTransfer to an optional StoreTransferGroup, an optional TransferRequest and an
 * optional InventoryBalance, each held as both a key and a reference. The TransferRequest is
 * matched on two parts: TransferRequestID and TransferRequestLocation against the request's
 * LocationCreated. Key setters drop a reference that no longer matches. Reference setters run
 * fixups that update the parents' StoreTransferAssociations collections and copy keys back. The
 * _settingFK flag stops a fixup started by a key setter from clearing the key that is being set.
 */
using System;
using System.Collections.Generic;
using POCO;
using System.Linq;

namespace CorpPOCO
{
    public class StoreTransferAssociation : StateTracker
    {
        #region Fields
    
        private int _storeTransferID;
        private int? _storeTransferGroupID;
        private int? _transferRequestID;
        private string _transferRequestLocation;
        private int? _inventoryBalanceID;
        private InventoryBalance _inventoryBalance;
        private StoreTransferGroup _storeTransferGroup;
        private StoreTransfer _storeTransfer;
        private TransferRequest _transferRequest;
    
        /// <summary>
        /// The flag is true only inside a key setter. It tells the fixups not to take their null
        /// branch, which would write null into the key being changed.
        /// </summary>
        private bool _settingFK = false;
        #endregion
    
        #region FK
		
		/// <summary>
		/// StoreTransferID is a non-nullable int, and FixupStoreTransfer has no null branch, so
		/// setting StoreTransfer to null leaves this key in place.
		/// </summary>
		public int StoreTransferID
		{
			get { return _storeTransferID; }
			set
			{
				try
				{
				    _settingFK = true;
					if (_storeTransferID != value)
					{
						if (StoreTransfer != null && StoreTransfer.StoreTransferID != value)
						{
							StoreTransfer = null;
						}																
						_storeTransferID = value;
					}
				}
				finally
				{
				    _settingFK = false;
				}
			}
		}
		
		/// <summary>
		/// Lifted int? comparison: null equals null, and any group ID differs from null. Example:
		/// with a linked group whose ID is 4, setting null sets StoreTransferGroup to null and then
		/// stores null.
		/// </summary>
		public int? StoreTransferGroupID
		{
			get { return _storeTransferGroupID; }
			set
			{
				try
				{
				    _settingFK = true;
					if (_storeTransferGroupID != value)
					{
						if (StoreTransferGroup != null && StoreTransferGroup.StoreTransferGroupID != value)
						{
							StoreTransferGroup = null;
						}																
						_storeTransferGroupID = value;
					}
				}
				finally
				{
				    _settingFK = false;
				}
			}
		}
		
		/// <summary>
		/// The TransferRequest property setter is bypassed here. The field is cleared directly and
		/// the fixup is called with skipKeys. Going through the property would run the null branch
		/// that clears both TransferRequestID and TransferRequestLocation, wiping the part of the
		/// key that is not being changed.
		/// </summary>
		public int? TransferRequestID
		{
			get { return _transferRequestID; }
			set
			{
				try
				{
				    _settingFK = true;
					if (_transferRequestID != value)
					{
						if (TransferRequest != null && TransferRequest.TransferRequestID != value)
						{
							var previousValue = _transferRequest;
							_transferRequest = null;
							FixupTransferRequest(previousValue, true);
						}																
						_transferRequestID = value;
					}
				}
				finally
				{
				    _settingFK = false;
				}
			}
		}
		
		/// <summary>
		/// The second key part is compared with the request's LocationCreated. A mismatch unlinks
		/// the request but keeps TransferRequestID.
		/// </summary>
		public string TransferRequestLocation
		{
			get { return _transferRequestLocation; }
			set
			{
				try
				{
				    _settingFK = true;
					if (_transferRequestLocation != value)
					{
						if (TransferRequest != null && TransferRequest.LocationCreated != value)
						{
							var previousValue = _transferRequest;
							_transferRequest = null;
							FixupTransferRequest(previousValue, true);
						}																
						_transferRequestLocation = value;
					}
				}
				finally
				{
				    _settingFK = false;
				}
			}
		}
		
		/// <summary>
		/// Example: InventoryBalance has ID 3 and this is set to 5. _settingFK becomes true, the
		/// balance is nulled and this row leaves its collection, the fixup skips clearing the key,
		/// and 5 is stored. The flag is then reset in finally, even if something throws.
		/// </summary>
		public int? InventoryBalanceID
		{
			get { return _inventoryBalanceID; }
			set
			{
				try
				{
				    _settingFK = true;
					if (_inventoryBalanceID != value)
					{
						if (InventoryBalance != null && InventoryBalance.InventoryBalanceID != value)
						{
							InventoryBalance = null;
						}																
						_inventoryBalanceID = value;
					}
				}
				finally
				{
				    _settingFK = false;
				}
			}
		}
		#endregion

		#region Navigation Properties

		/// <summary>
		/// Setting a balance adds this row to its StoreTransferAssociations and copies its
		/// InventoryBalanceID. Setting null outside a key setter also nulls InventoryBalanceID.
		/// </summary>
		public InventoryBalance InventoryBalance
		{
		    get { return _inventoryBalance; }
		    set
		    {
		        if (!ReferenceEquals(_inventoryBalance, value))
		        {
		            var previousValue = _inventoryBalance;
		            _inventoryBalance = value;
		            FixupInventoryBalance(previousValue);
		        }
		    }
		}
		
		public StoreTransferGroup StoreTransferGroup
		{
		    get { return _storeTransferGroup; }
		    set
		    {
		        if (!ReferenceEquals(_storeTransferGroup, value))
		        {
		            var previousValue = _storeTransferGroup;
		            _storeTransferGroup = value;
		            FixupStoreTransferGroup(previousValue);
		        }
		    }
		}
		
		public StoreTransfer StoreTransfer
		{
		    get { return _storeTransfer; }
		    set
		    {
		        if (!ReferenceEquals(_storeTransfer, value))
		        {
		            var previousValue = _storeTransfer;
		            _storeTransfer = value;
		            FixupStoreTransfer(previousValue);
		        }
		    }
		}
		
		public TransferRequest TransferRequest
		{
		    get { return _transferRequest; }
		    set
		    {
		        if (!ReferenceEquals(_transferRequest, value))
		        {
		            var previousValue = _transferRequest;
		            _transferRequest = value;
		            FixupTransferRequest(previousValue);
		        }
		    }
		}

		#endregion
		#region Association Fixup

		/// <summary>
		/// In the non-null branch, the copied ID already matches the reference, so the
		/// InventoryBalanceID setter keeps the link.
		/// </summary>
		private void FixupInventoryBalance(InventoryBalance previousValue)
		{
		    if (previousValue != null && previousValue.StoreTransferAssociations.Contains(this))
		    {
		        previousValue.StoreTransferAssociations.Remove(this);
		    }

		    if (InventoryBalance != null)
		    {
		        if (!InventoryBalance.StoreTransferAssociations.Contains(this))
		        {
		            InventoryBalance.StoreTransferAssociations.Add(this);
		       }
		        if (InventoryBalanceID != InventoryBalance.InventoryBalanceID)
		        {
		            InventoryBalanceID = InventoryBalance.InventoryBalanceID;
		        }
		    }
		    else if (!_settingFK)
		    {
		        InventoryBalanceID = null;
		    }
		}
		
		/// <summary>
		/// Mirrors FixupInventoryBalance for the group side, including clearing
		/// StoreTransferGroupID when the group is set to null outside a key setter.
		/// </summary>
		private void FixupStoreTransferGroup(StoreTransferGroup previousValue)
		{
		    if (previousValue != null && previousValue.StoreTransferAssociations.Contains(this))
		    {
		        previousValue.StoreTransferAssociations.Remove(this);
		    }

		    if (StoreTransferGroup != null)
		    {
		        if (!StoreTransferGroup.StoreTransferAssociations.Contains(this))
		        {
		            StoreTransferGroup.StoreTransferAssociations.Add(this);
		       }
		        if (StoreTransferGroupID != StoreTransferGroup.StoreTransferGroupID)
		        {
		            StoreTransferGroupID = StoreTransferGroup.StoreTransferGroupID;
		        }
		    }
		    else if (!_settingFK)
		    {
		        StoreTransferGroupID = null;
		    }
		}
		
		/// <summary>
		/// This is a one-to-one link, so the fixup assigns the transfer's StoreTransferAssociation
		/// directly rather than going through a collection. The old transfer is released only if it
		/// still points at this association.
		/// </summary>
		private void FixupStoreTransfer(StoreTransfer previousValue)
		{
		    if (previousValue != null && ReferenceEquals(previousValue.StoreTransferAssociation, this))
		    {
		        previousValue.StoreTransferAssociation = null;
		    }

		    if (StoreTransfer != null)
		    {
		        StoreTransfer.StoreTransferAssociation = this;
		        if (StoreTransferID != StoreTransfer.StoreTransferID)
		        {
		            StoreTransferID = StoreTransfer.StoreTransferID;
		        }
		    }
		}
		
		/// <summary>
		/// TransferRequestID is copied before TransferRequestLocation. Each setter compares its own
		/// part with the already-linked request, finds a match and keeps the link. The null branch
		/// clears both parts together, and only when neither _settingFK nor skipKeys is set.
		/// </summary>
		private void FixupTransferRequest(TransferRequest previousValue, bool skipKeys = false)
		{
		    if (previousValue != null && previousValue.StoreTransferAssociations.Contains(this))
		    {
		        previousValue.StoreTransferAssociations.Remove(this);
		    }

		    if (TransferRequest != null)
		    {
		        if (!TransferRequest.StoreTransferAssociations.Contains(this))
		        {
		            TransferRequest.StoreTransferAssociations.Add(this);
		       }
		        if (TransferRequestID != TransferRequest.TransferRequestID)
		        {
		            TransferRequestID = TransferRequest.TransferRequestID;
		        }
		        if (TransferRequestLocation != TransferRequest.LocationCreated)
		        {
		            TransferRequestLocation = TransferRequest.LocationCreated;
		        }
		    }
		    else if (!_settingFK && !skipKeys)
		    {
		        TransferRequestID = null;
		        TransferRequestLocation = null;
		    }
		}

		#endregion
    }
}
