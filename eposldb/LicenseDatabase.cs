/*
 * Reads and writes three tables through an Entity Framework context: license rows keyed by CID and
 * P, name/value settings, and messages tied to SN. The connection string is built once from a
 * server and database name. Each method opens its own context, does one query or change, and
 * reports the outcome through an out Message of "OK", "Not Found" or "Error" next to its return
 * value. Any exception is caught and turned into "Error" with null or false, so callers must check
 * Message or the return value to tell a failure from an empty result.
 */
using draveVo;
using System;
using System.Collections.Generic;
using System.Linq;

namespace eposldb
{
    public class LicenseDatabase
        {
        private string ConnectionString = String.Empty;

        public LicenseDatabase(string ServerName, string DatabaseName)
            {
            // The string points Entity Framework at the model's csdl, ssdl and msl resources and
            // wraps the SQL Server connection string in escaped quotes. It uses Windows
            // authentication and allows multiple active result sets. ServerName and DatabaseName
            // are inserted exactly as given.
            ConnectionString = "metadata=res://*/eposlModel.csdl|res://*/eposlModel.ssdl|res://*/eposlModel.msl;provider=System.Data.SqlClient;provider connection string=\";Data Source=" + ServerName + ";Initial Catalog=" + DatabaseName + ";Integrated Security=True;MultipleActiveResultSets=True\";";
            }

        public ESCL GetL(string CID, string P, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // A row must match both CID and P; if several match, only the first one the query
                // returns is used.
                var L = ctx.ESCLs.FirstOrDefault(license => license.CID == CID && license.P == P);
                if (L != null)
                    {
                    Message = "OK";
                    return L;
                    }
                else
                    {
                    Message = "Not Found";
                    return null;
                    }
                }
            catch 
                {
                Message = "Error";
                return null;
                }
            }
        public bool SaveL(string CID, string P, string SN, string ES, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // Replaces rather than updates: the delete runs at once, before SaveChanges, and
                // the insert follows. If the insert throws, the method returns false and the old
                // row has already been removed. Null keys are sent to the delete as empty strings,
                // while the new row keeps the original null.
                ctx.Database.ExecuteSqlCommand("delete from escl where cid = {0} and p = {1}", CID ?? String.Empty, P ?? String.Empty);
                var license = new ESCL();
                license.CID = CID; license.P = P; license.SN = SN; license.ES = ES;
                ctx.ESCLs.Add(license);
                ctx.SaveChanges();
                Message = "OK";
                return true;
                }
            catch
                {
                Message = "Error";
                return false;
                }
            }
        public bool DeleteL(string CID, string P, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                var l = ctx.ESCLs.FirstOrDefault(license => license.CID == CID && license.P == P);
                if (l != null)
                    {
                    // Only the first matching row is removed; other rows with the same CID and P
                    // stay.
                    ctx.ESCLs.Remove(l);
                    ctx.SaveChanges();
                    Message = "OK";
                    return true;
                    }
                Message = "Not Found";
                return false;
                }
            catch
                {
                Message = "Error";
                return false;
                }
            }

        public List<ESCSetting> GetSettings(out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // Message is set before the query runs; if ToList throws, the catch overwrites it
                // with "Error".
                Message = "OK";
                // An empty table gives an empty list, not null.
                return ctx.ESCSettings.ToList();
                }
            catch
                {
                Message = "Error";
                return null;
                }
            }
        public bool SaveSetting(string Name, string Value, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // Uses the same delete-then-insert replacement as SaveL, keyed only by Name.
                ctx.Database.ExecuteSqlCommand("delete from escsettings where name = {0}", Name ?? String.Empty);
                var setting = new ESCSetting();
                setting.Name = Name; setting.Value = Value; 
                ctx.ESCSettings.Add(setting);
                ctx.SaveChanges();
                Message = "OK";
                return true;
                }
            catch
                {
                Message = "Error";
                return false;
                }
            }


        public List<ESCMessage> GetMessages(string SN, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                Message = "OK";
                // An SN with no messages gives an empty list; null comes back only on error.
                return ctx.ESCMessages.Where(message => message.SN == SN).ToList();
                }
            catch
                {
                Message = "Error";
                return null;
                }
            }
        public bool SaveMessage(string SN, int MessageID, string MessageText, DateTime DateReceived, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // Adds a new row on every call, with no check here for an existing MessageID.
                var message = new ESCMessage();
                message.SN = SN; 
                message.MessageID = MessageID; message.MessageText = MessageText; message.DateReceived = DateReceived;
                ctx.ESCMessages.Add(message);
                ctx.SaveChanges();
                Message = "OK";
                return true;
                }
            catch
                {
                Message = "Error";
                return false;
                }
            }
        public bool ClearMessage(int MessageID, out string Message)
            {
            try
                {
                var ctx = new eposlEntities(ConnectionString);
                // Matches on MessageID alone, whatever the SN. The row is kept and only stamped
                // with the local time, and a second call overwrites that stamp.
                var m = ctx.ESCMessages.FirstOrDefault(message => message.MessageID == MessageID);
                if (m != null)
                    {
                    m.DateCleared = DateTime.Now;
                    ctx.SaveChanges();
                    Message = "OK";
                    return true;
                    }
                Message = "Not Found";
                return false;
                }
            catch
                {
                Message = "Error";
                return false;
                }
            }
        }
}
