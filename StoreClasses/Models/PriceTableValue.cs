/*
 * One price table row: a price for a LowEnd to HighEnd span, linked to its table.
 */
namespace StoreClasses.Models
{
	public class PriceTableValue
	{
		public int PriceTableID { get; set; }
		public int PriceTableValueID { get; set; }
		public decimal LowEnd { get; set; }
		public decimal HighEnd { get; set; }
		public decimal Price { get; set; }

		public virtual PriceTable PriceTable { get; set; }
	}
}
