/*
 * Holds one message for an employee: its text, sender and send time, and Deleted and Unread flags
 * that are false on a new object.
 */
using System;

namespace StoreClasses.Models
{
    public partial class Messaging
    {
        public int MessageID { get; set; }
        public string EmployeeID { get; set; }
        public bool Deleted { get; set; }
        public string Message { get; set; }
        public bool Unread { get; set; }
        public Nullable<System.DateTime> DateSent { get; set; }
        public string Sender { get; set; }
    }
}
