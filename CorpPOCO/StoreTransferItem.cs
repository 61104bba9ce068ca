/*
 * Holds quantity and cost values for one ItemID within a StoreTransfer, linked to that transfer by
 * StoreTransferID and a StoreTransfer reference. The key setter drops the reference on a mismatch.
 * The reference setter moves the row between transfers' StoreTransferItems collections and copies
 * the transfer's ID. Setting the reference to null keeps the last StoreTransferID.
 */
using System;
using System.Collections.Generic;
using POCO;
using System.Linq;

namespace CorpPOCO
{
    public class StoreTransferItem : StateTracker
    {
    
        #region Fields
    
        private int _storeTransferID;
        private StoreTransfer _storeTransfer;
    
        #endregion
    
        #region FK
		
		/// <summary>
		/// StoreTransfer.StoreTransferID changes its own field before calling this for each item.
		/// That makes the check below false, so the item keeps its transfer.
		/// </summary>
		public int StoreTransferID
		{
			get { return _storeTransferID; }
			set
			{
				if (_storeTransferID != value)
				{
					if (StoreTransfer != null && StoreTransfer.StoreTransferID != value)
					{
						StoreTransfer = null;
					}																
					_storeTransferID = value;
				}
			}
		}
		#endregion
		
		#region Properties
    
		/// <summary>
		/// ItemID is a plain string with no Item reference or fixup behind it.
		/// </summary>
		public string ItemID { get; set; }
		public decimal NewQuantity { get; set; }
		public decimal UsedQuantity { get; set; }
		public decimal NewCost { get; set; }
		public decimal UsedCost { get; set; }
		public decimal NewQuantityRequested { get; set; }
		public decimal UsedQuantityRequested { get; set; }
		public decimal NewQuantityReceived { get; set; }
		public decimal UsedQuantityReceived { get; set; }

		#endregion

		#region Associations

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

		#endregion
		#region Association Fixup

		/// <summary>
		/// Example: moving from transfer 7 to transfer 9 removes the row from 7's collection, and
		/// 7's handler leaves it alone because StoreTransfer already refers to 9. The row is then
		/// added to 9's collection, and StoreTransferID changes from 7 to 9.
		/// </summary>
		private void FixupStoreTransfer(StoreTransfer previousValue)
		{
		    if (previousValue != null && previousValue.StoreTransferItems.Contains(this))
		    {
		        previousValue.StoreTransferItems.Remove(this);
		    }

		    if (StoreTransfer != null)
		    {
		        if (!StoreTransfer.StoreTransferItems.Contains(this))
		        {
		            StoreTransfer.StoreTransferItems.Add(this);
		        }
		        if (StoreTransferID != StoreTransfer.StoreTransferID)
		        {
		            StoreTransferID = StoreTransfer.StoreTransferID;
		        }
		    }
		}

		#endregion
    }
}
