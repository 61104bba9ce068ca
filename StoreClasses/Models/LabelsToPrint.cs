/*
 * Label counts per item, with separate new and used quantities held as doubles.
 */
namespace StoreClasses.Models
{
    public class LabelsToPrint
    {
        public string ItemNum { get; set; }
        public double New_Quantity { get; set; }
        public double Used_Quantity { get; set; }
    }
}
