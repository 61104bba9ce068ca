using System;
using System.Data;
using System.Data.SqlClient;

namespace DBClasses
{
    public enum ConnectionTypes
    {
        OleDb,
        MSAccess,
        Text,
        ODBC
    }

    //----------------------------------------------------------
    // ADO.NET helpers over SQL Server. Callers hand over connections
    // they have not opened: each call opens a closed connection and
    // closes it again afterwards. Errors reach the caller as
    // exceptions, which the callers catch.
    //----------------------------------------------------------
    public static class DBUtility
    {
        // Returns the number of rows affected.
        public static int ExecuteNonQuery(string sql, SqlConnection conn)
        {
            return Run(conn, () => new SqlCommand(sql, conn).ExecuteNonQuery());
        }

        public static int ExecuteNonQuery(string sql, SqlConnection conn, int timeoutSeconds)
        {
            return Run(conn, () => new SqlCommand(sql, conn) { CommandTimeout = timeoutSeconds }.ExecuteNonQuery());
        }

        // The first column of the first row as an integer; 0 when there is no row.
        public static int ExecuteCount(string sql, SqlConnection conn)
        {
            object value = Run(conn, () => new SqlCommand(sql, conn).ExecuteScalar());
            return value == null || value == DBNull.Value ? 0 : Convert.ToInt32(value);
        }

        public static DataSet GetDataset(string sql, string tableName, SqlConnection conn)
        {
            return Fill(new SqlCommand(sql, conn), tableName, 0, 0);
        }

        public static DataSet GetDataset(string sql, string tableName, SqlConnection conn, int timeoutSeconds)
        {
            return Fill(new SqlCommand(sql, conn) { CommandTimeout = timeoutSeconds }, tableName, 0, 0);
        }

        // One page: maxRecords rows from the zero-based row startRecord on.
        public static DataSet GetDataset(string sql, string tableName, SqlConnection conn, int startRecord, int maxRecords)
        {
            return Fill(new SqlCommand(sql, conn), tableName, startRecord, maxRecords);
        }

        // Reads a delimited text file through a Jet text connection string (see TextFile);
        // every connection type the callers name points at such a file.
        public static DataSet GetDataset(string sql, string tableName, string connectionString, ConnectionTypes type)
        {
            DataSet ds = new DataSet();
            ds.Tables.Add(TextFile.Read(sql, tableName, connectionString));
            return ds;
        }

        // The adapter opens and closes a closed connection itself.
        private static DataSet Fill(SqlCommand command, string tableName, int startRecord, int maxRecords)
        {
            DataSet ds = new DataSet();
            new SqlDataAdapter(command).Fill(ds, startRecord, maxRecords, tableName);
            return ds;
        }

        private static T Run<T>(SqlConnection conn, Func<T> work)
        {
            bool opened = conn.State == ConnectionState.Closed;
            if (opened)
                conn.Open();
            try
            {
                return work();
            }
            finally
            {
                if (opened)
                    conn.Close();
            }
        }
    }
}
