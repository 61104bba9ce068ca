using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The store's three tax names and rates.
	/// </summary>
	public partial class Tax_Rate
	{
		public string Store_ID { get; set; }
		public string Tax1_Name { get; set; }
		public Nullable<float> Tax1_Rate { get; set; }
		public string Tax2_Name { get; set; }
		public Nullable<float> Tax2_Rate { get; set; }
		public string Tax3_Name { get; set; }
		public Nullable<float> Tax3_Rate { get; set; }
	}
}
