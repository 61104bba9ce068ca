/*
 * Carries the fields of one message, filled from its Messagings row when the wrapper is built from
 * a message ID.
 */
using StoreClasses.Models;
using System;
using System.Linq;

namespace StoreClasses
{
    public class MessagingWrapper
    {
        public int MessageID;
        public string EmployeeID;
        public bool Deleted;
        public string Message;
        public bool Unread;
        public string Sender;
        public DateTime DateSent;
        /// <summary>
        /// Every instance opens its own entity context, including one built by the parameterless
        /// constructor.
        /// </summary>
        public esc_v20Entities1 db = EntityUtility.getEntities();

        public MessagingWrapper()
        { }
        public MessagingWrapper(int mMessageID)
        {
            // First throws when no message has this ID.
            Messaging mesg = db.Messagings.Where(z => z.MessageID == mMessageID).First();
            this.MessageID = mesg.MessageID;
            // A null send date becomes the current time at loading.
            this.DateSent = mesg.DateSent != null ? (DateTime)mesg.DateSent : DateTime.Now;
            this.Deleted = mesg.Deleted;
            this.EmployeeID = mesg.EmployeeID;
            this.Message = mesg.Message;
            this.Unread = mesg.Unread;
            this.Sender = mesg.Sender;
        }


    }
}
