/*
 * A note text attached to a customer and store, with its own ID.
 */
namespace StoreClasses.Models
{
	public class Customer_Notes
	{
		public int NotesID { get; set; }
		public string CustNum { get; set; }
		public string Notes { get; set; }
		public string Store_ID { get; set; }
	}
}
