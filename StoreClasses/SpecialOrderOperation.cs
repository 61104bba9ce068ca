/*
 * Describes one special-order action, and ToString flattens it into a pipe-separated line of type,
 * order ID, customer ID and item ID, plus the amount for additional deposits only.
 */
namespace StoreClasses
{
    public class SpecialOrderOperation
    {
        public enum SpecialOrderOperationTypes
        {
            InitialDeposit,
            AdditionalDeposit,
            Refund,
            Finalize
        }

        public SpecialOrderOperationTypes OperationType;
        public int? SpecialOrderID;

        public string CustomerID;
        public decimal? Amount;
        public string ItemID;

        public override string ToString()
        {
            string s = "";

            switch (OperationType)
            {
                case SpecialOrderOperationTypes.AdditionalDeposit: s += "AdditionalDeposit"; break;
                case SpecialOrderOperationTypes.Finalize: s += "Finalize"; break;
                case SpecialOrderOperationTypes.InitialDeposit: s += "InitialDeposit"; break;
                case SpecialOrderOperationTypes.Refund: s += "Refund"; break;
            }

            // Null fields become empty, so an AdditionalDeposit for order 12, customer C1, item X
            // and amount 25 gives "AdditionalDeposit|12|C1|X|25", and a Refund with no order ID
            // gives "Refund||C1|X|".
            s += "|" + SpecialOrderID.ToString() + "|" + CustomerID + "|" + ItemID + "|";

            if (OperationType == SpecialOrderOperationTypes.AdditionalDeposit)
                s += Amount.ToString();

            return s;
        }
    }
}
