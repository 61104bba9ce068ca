using System.Data;
using System.Data.SqlClient;

namespace DBClasses
{
    //----------------------------------------------------------
    // A table read with selectSql whose added, changed and deleted
    // rows Update() writes back. The schema comes with its keys and
    // constraints, so Table.Rows.Add refuses a row with a null in a
    // NOT NULL column (the loaders of VendorClasses rely on that).
    //----------------------------------------------------------
    public class DataClassSQL
    {
        private readonly SqlDataAdapter adapter;

        public DataTable Table { get; }

        public DataClassSQL(string selectSql, string tableName, SqlConnection conn, bool updatable)
        {
            adapter = new SqlDataAdapter(selectSql, conn) { MissingSchemaAction = MissingSchemaAction.AddWithKey };
            if (updatable)
                new SqlCommandBuilder(adapter);
            Table = new DataTable(tableName);
            adapter.Fill(Table);
        }

        // Returns the number of rows written.
        public int Update()
        {
            return adapter.Update(Table);
        }
    }
}
