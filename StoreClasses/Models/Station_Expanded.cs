/*
 * Stores one station setting as a Parameter and Value pair, keyed by Station_Number and Store_ID.
 */
namespace StoreClasses.Models
{
    public partial class Station_Expanded
    {
        public string Station_Number { get; set; }
        public string Store_ID { get; set; }
        public string Parameter { get; set; }
        public string Value { get; set; }

        public virtual Setup Setup { get; set; }
    }
}
