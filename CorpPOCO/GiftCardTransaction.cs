/*
 * A dated, typed amount against a GiftCard, linked by GiftCardID, with an optional InvoiceID.
 * Setting GiftCard moves this entry from the old card's GiftCardTransactions to the new one's and
 * copies the id. Setting a GiftCardID that the linked card does not carry detaches that card.
 */
using System;
using POCO;
namespace CorpPOCO
{
    		public class GiftCardTransaction : StateTracker
		{
            #region Primitive Properties
            public int TransactionID { get; set; }

            public string StoreID { get; set; }

            private string _giftCardID;
            public string GiftCardID
            {
                get { return _giftCardID; }
                set
                {
                    if (_giftCardID != value)
                    {
                        // Detaching goes through the GiftCard setter, so this entry is also
                        // removed from the old card's collection before the new id is stored.
                        if (GiftCard != null && GiftCard.GiftCardID != value)
                        {
                            GiftCard = null;
                        }
                        _giftCardID = value;
                    }
                }
            }

            public DateTime Date { get; set; }

            public string Type { get; set; }

            public decimal Amount { get; set; }

            public int? InvoiceID { get; set; }


            #endregion

            #region Navigation Properties
            private GiftCard _giftCard;
            public GiftCard GiftCard
            {
                get { return _giftCard; }
                set
                {
                    if (!ReferenceEquals(_giftCard, value))
                    {
                        var previousValue = _giftCard;
                        _giftCard = value;
                        FixupGiftCard(previousValue);
                    }
                }
            }
            #endregion

            #region Association Fixup
            /// <summary>
            /// Both steps check Contains first. That check keeps the card's collection handler and
            /// this method from calling each other again, since each finds the work already done.
            /// </summary>
            private void FixupGiftCard(GiftCard previousValue)
            {
                if (previousValue != null && previousValue.GiftCardTransactions.Contains(this))
                {
                    previousValue.GiftCardTransactions.Remove(this);
                }

                if (GiftCard != null)
                {
                    if (!GiftCard.GiftCardTransactions.Contains(this))
                    {
                        GiftCard.GiftCardTransactions.Add(this);
                    }
                    if (GiftCardID != GiftCard.GiftCardID)
                    {
                        GiftCardID = GiftCard.GiftCardID;
                    }
                }
            }
            #endregion

        }
}
