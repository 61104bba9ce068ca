/*
 * Runs SQL text against SQL Server through ADO.NET. The GetDataSet overloads fill a new DataSet
 * whose one result table is named "Table1", and ExecuteSQL runs a statement and returns how many
 * rows it affected. Connection strings are built by joining the server and database names, plus
 * user id and password in the credential overloads, with integrated security set. Each method
 * catches every exception and returns null, or 0 for ExecuteSQL.
 */
using System.Data;
using System.Data.SqlClient;

namespace Utilities
{
    public static class Database
    {
        // **********************************************************************
        // An ADO.NET utility that helps the programmer to easily manage
        // SQL Server data connections and commands.
        // **********************************************************************
        public static DataSet GetDataSet(string SQL, string Server, string Database)
        {
            try
            {
                // Create Connection
                SqlConnection objConn = new SqlConnection("Persist Security Info=False;Integrated Security=True;Server="+ Server + ";Database=" + Database);
                // Create Command
                string cmdText = SQL;
                SqlDataAdapter objDataAdapter = new SqlDataAdapter(new SqlCommand(cmdText, objConn));
                DataSet objDataSet = new DataSet();
                // Fill opens the closed connection itself and closes it again afterwards, so the
                // connection is never opened beforehand here.
                objDataAdapter.Fill(objDataSet, "Table1");
                return objDataSet;
            }
            catch
            {
                return null;
            }
        }

        public static DataSet GetDataSet(string SQL, string Server, string Database, string UserName, string Password)
        {
            try
            {
                // Create Connection
                string ConnectionString = "Persist Security Info=False;Integrated Security=True;Server=" + Server + ";Database=" + Database;
                // The user id and password are added after the base settings, so the finished
                // string carries both these credentials and the integrated security setting.
                ConnectionString = ConnectionString + ";user id=" + UserName + ";Password=" + Password;
                SqlConnection objConn = new SqlConnection(ConnectionString);
                // Create Command
                string cmdText = SQL;
                SqlDataAdapter objDataAdapter = new SqlDataAdapter(new SqlCommand(cmdText, objConn));
                DataSet objDataSet = new DataSet();
                objDataAdapter.Fill(objDataSet, "Table1");
                return objDataSet;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// The caller owns this connection. Fill leaves it as it was found: an open connection
        /// stays open, and a closed one is opened for the query and then closed again.
        /// </summary>
        public static DataSet GetDataSet(string SQL, SqlConnection Conn)
        {
            try
            {
                string cmdText = SQL;
                SqlDataAdapter objDataAdapter = new SqlDataAdapter(new SqlCommand(cmdText, Conn));
                DataSet objDataSet = new DataSet();
                objDataAdapter.Fill(objDataSet, "Table1");
                return objDataSet;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Only builds the connection object without opening it. The caller must open and dispose
        /// it, and a malformed connection string makes the constructor throw, which returns null
        /// here.
        /// </summary>
        public static SqlConnection CreateConnection(string Server, string Database, string UserName, string Password)
        {
            try
            {
                string ConnectionString = "Persist Security Info=False;Integrated Security=True;Server=" + Server + ";Database=" + Database;
                ConnectionString = ConnectionString + ";user id=" + UserName + ";Password=" + Password;
                return new SqlConnection(ConnectionString);
            }
            catch
            {
                return null;
            }
        }

        public static int ExecuteSQL(string SQL, string Server, string Database)
        {
            try
            {
                // Create Connection
                using (SqlConnection objConn = new SqlConnection("Persist Security Info=False;Integrated Security=True;Server=" + Server + ";Database=" + Database))
                {
                    objConn.Open();
                    //
                    string cmdText = SQL;
                    SqlCommand objCommand = new SqlCommand(cmdText, objConn);
                    // For INSERT, UPDATE or DELETE this is the number of rows changed (an UPDATE
                    // touching 3 rows gives 3). Other statements give -1.
                    int Rows = objCommand.ExecuteNonQuery();
                    objConn.Close();
                    return Rows;
                }
            }
            catch
            {
                // A connection or execution failure also gives 0, the same value as a statement
                // that changed no rows.
                return 0;
            }
        }
    }
}
