// Stands in for SQL Server Management Objects (SMO): databases, tables and columns of a server,
// looked up and changed with T-SQL as SMO does. Names compare without regard to case.
using System;
using System.Data.SqlClient;

namespace Microsoft.SqlServer.Management.Smo
{
    public class DatabaseCollection
    {
        private readonly Server server;

        internal DatabaseCollection(Server server)
        {
            this.server = server;
        }

        public bool Contains(string name)
        {
            // Each call asks the server again, so a database made since is found at once; SMO
            // fills a collection once and sees later changes only after Refresh.
            return Convert.ToInt32(server.Scalar("master", "select count(*) from master.sys.databases where name = @name", new SqlParameter("@name", name))) > 0;
        }

        // Null for a database that does not exist, as in SMO.
        public Database this[string name] => Contains(name) ? new Database(server, name) : null;
    }

    public class Database
    {
        internal Database(Server parent, string name)
        {
            Parent = parent;
            Name = name;
            Tables = new TableCollection(this);
        }

        public Server Parent { get; }

        public string Name { get; }

        public TableCollection Tables { get; }

        public void Shrink(int percentFreeSpace, ShrinkMethod method)
        {
            string option = method == ShrinkMethod.NoTruncate ? ", notruncate" : method == ShrinkMethod.TruncateOnly ? ", truncateonly" : "";
            Parent.Execute(Name, "dbcc shrinkdatabase (@name, @percent" + option + ")", new SqlParameter("@name", Name), new SqlParameter("@percent", percentFreeSpace));
        }

        // SMO empties the log this way on servers before SQL Server 2008 (version 10).
        public void TruncateLog()
        {
            Parent.Execute(Name, "backup log @name with truncate_only", new SqlParameter("@name", Name));
        }
    }

    public class TableCollection
    {
        private readonly Database database;

        internal TableCollection(Database database)
        {
            this.database = database;
        }

        public bool Contains(string name)
        {
            // Any base table of that name counts, whatever its schema, while SMO's lookup by a
            // bare name uses the default schema.
            return Convert.ToInt32(database.Parent.Scalar(database.Name, "select count(*) from INFORMATION_SCHEMA.TABLES where TABLE_TYPE = 'BASE TABLE' and TABLE_NAME = @name", new SqlParameter("@name", name))) > 0;
        }

        public Table this[string name] => Contains(name) ? new Table(database, name) : null;
    }

    public class Table
    {
        internal Table(Database parent, string name)
        {
            Parent = parent;
            Name = name;
            Columns = new ColumnCollection(this);
        }

        public Database Parent { get; }

        public string Name { get; }

        public ColumnCollection Columns { get; }

        public void Drop()
        {
            Parent.Parent.Execute(Parent.Name, "drop table " + Server.Quote(Name));
        }
    }

    public class ColumnCollection
    {
        private readonly Table table;

        internal ColumnCollection(Table table)
        {
            this.table = table;
        }

        public bool Contains(string name)
        {
            return Convert.ToInt32(table.Parent.Parent.Scalar(table.Parent.Name, "select count(*) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @table and COLUMN_NAME = @name", new SqlParameter("@table", table.Name), new SqlParameter("@name", name))) > 0;
        }
    }
}
