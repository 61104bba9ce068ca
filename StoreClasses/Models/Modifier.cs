using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An item offered as a modifier of another item.
	/// </summary>
	public partial class Modifier
	{
		public string ItemNum { get; set; }
		public string Modifier_ItemNum { get; set; }
		public string Store_ID { get; set; }
	}
}
