/*
 * Extra customer details tied to a customer by CustNum: identification, physical description,
 * birthdate and a text messaging flag.
 */
using System;

namespace StoreClasses.Models
{
	public class Customer_Expanded
	{
		public string CustNum { get; set; }
		public string IDNumber { get; set; }
		public string IDType { get; set; }
		public string Eyecolor { get; set; }
		public string Race { get; set; }
		public string Gender { get; set; }
		/// <summary>
		/// Nullable, so an unknown birthdate stays null.
		/// </summary>
		public Nullable<DateTime> Birthdate { get; set; }
		public string HairColor { get; set; }
		public string Height { get; set; }
		public string Weight { get; set; }
		public string Store_ID { get; set; }
		public bool TextMessaging { get; set; }
	}
}
