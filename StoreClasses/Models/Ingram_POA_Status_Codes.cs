using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An Ingram acknowledgement status code.
	/// </summary>
	public partial class Ingram_POA_Status_Codes
	{
		public string Code { get; set; }
		public string Description { get; set; }
	}
}
