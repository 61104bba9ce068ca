/*
 * Employee record: login and swipe data, wage, lockout and password expiry fields, a price change
 * limit, contact details and scheduler visibility.
 */
using System;

namespace StoreClasses.Models
{
	public class Employee
	{
		public Employee()
		{
			// Sets ShowOnScheduler to false on each new employee. A bool already defaults to
			// false, so this only makes the starting value explicit.
			ShowOnScheduler = false;
		}

		public string Cashier_ID { get; set; }
		public string Store_ID { get; set; }
		public string CustNum { get; set; }
		public string Dept_ID { get; set; }
		public string Password { get; set; }
		public string Swipe_ID { get; set; }
		public Nullable<decimal> Hourly_Wage { get; set; }
		public int Form_Color { get; set; }
		public string CDL { get; set; }
		public string Name { get; set; }
		public bool Dirty { get; set; }
		public Nullable<System.DateTime> Last_DDR { get; set; }
		public bool Active { get; set; }
		public bool Admin { get; set; }
		public int FailedAttempts { get; set; }
		/// <summary>
		/// LockedUntil and PasswordExpires are nullable, so either can stay empty when no time is
		/// stored.
		/// </summary>
		public Nullable<System.DateTime> LockedUntil { get; set; }
		public Nullable<System.DateTime> PasswordExpires { get; set; }
		public string TPOSPassword { get; set; }

		/// <summary>
		/// This is a decimal and not nullable, so a new employee starts with a limit of zero.
		/// </summary>
		public decimal PriceChangeLimit { get; set; }

		public string FirstName { get; set; }
		public string LastName { get; set; }
		public string Address { get; set; }
		public string Address2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip { get; set; }
		public string Phone { get; set; }
		public string Email { get; set; }
		public string PayrollID { get; set; }
		public string Notes { get; set; }
		public bool ShowOnScheduler { get; set; }
	}
}
