/*
 * Lists, flags and adds employee messages through one entity context that is created with each
 * instance and shared by all its methods. Reads return MessagingWrapper objects, the read and
 * delete flags are set by direct SQL updates, and sending adds a row and saves it.
 */
using StoreClasses.Models;
using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    public class MessagingManagement
    {
        private string mServer;
        esc_v20Entities1 db = EntityUtility.getEntities();

        public MessagingManagement(string Server)
        {
            
        }

        public List<MessagingWrapper> GetAllMessagesForEmployee(string mEmployeeID)
        {
            List<MessagingWrapper> mesgs = new List<MessagingWrapper>();
            // The employee ID is matched in any letter case and soft-deleted rows are dropped;
            // read and unread messages are both kept.
            List<Messaging> Messages = db.Messagings.Where(z => z.EmployeeID.ToUpper() == mEmployeeID.ToUpper() && z.Deleted == false).ToList();

            foreach (Messaging m in Messages)
            {
                // Each wrapper reloads its message by ID through its own new context, so this
                // costs one extra query per message.
                mesgs.Add(new MessagingWrapper(m.MessageID));
            }

            return mesgs;
        }

        public bool MarkMessageRead(int MessageID)
        {
            try
            {
                int count = db.Database.ExecuteSqlCommand("update messaging set unread = 0 where messageid = {0}", MessageID);
                // A count of zero means no row has that MessageID.
                if (count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }

        public bool MarkMessageDeleted(int MessageID)
        {
            try
            {
                // Deletion only sets the flag; the row stays, and GetAllMessagesForEmployee stops
                // returning it.
                int count = db.Database.ExecuteSqlCommand("update messaging set deleted = 1 where messageid = {0}", MessageID);
                if (count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }

        public bool SendMessage(MessagingWrapper mw)
        {
            try
            {
                // The MessageID, Deleted and Unread values of mw are ignored, so every sent
                // message starts unread and not deleted.
                Messaging msg = new Messaging();
                msg.Sender = mw.Sender;
                msg.Deleted = false;
                msg.DateSent = mw.DateSent;
                msg.EmployeeID = mw.EmployeeID;
                msg.Message = mw.Message;
                msg.Unread = true;
                db.Messagings.Add(msg);
                db.SaveChanges();

                return true;

            }
            catch
            {
                return false;
            }
        }

    }
}
