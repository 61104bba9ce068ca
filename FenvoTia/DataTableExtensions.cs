using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;

namespace FenvoTia
{
    /// <summary>
    /// Extension method to convert a basic ienumerable to DataTable
    /// </summary>
    public static class DataTableExtensions
    {
        /// <summary>
        /// Extension method to convert a basic ienumerable to DataTable
        /// </summary>
        public static DataTable ToDataTable<T>(this IEnumerable<T> collection)
        {
            // Columns come only from the public properties of T as declared, not the runtime type
            // of each item, so properties found only on derived types are never included.
            var dataTable = new DataTable("DataTable");
            PropertyInfo[] props = typeof(T).GetProperties();
            foreach (PropertyInfo prop in props)
            {
                Type propType = prop.PropertyType;
                // Is it a nullable type? Get underlying type
                if (propType.IsGenericType)
                {
                    // Any generic type takes its first type argument, not just Nullable, so a
                    // List<string> property becomes a string column.
                    propType = propType.GetGenericArguments()[0];
                }
                // Two properties with the same name make Add throw DuplicateNameException.
                dataTable.Columns.Add(prop.Name, propType);
            }
            foreach (T record in collection)
            {
                var dataRow = dataTable.NewRow();
                dataRow.BeginEdit();
                foreach (PropertyInfo prop in props)
                {
                    // Null values are skipped, which leaves the cell as DBNull.
                    if (prop.GetValue(record, null) != null)
                    {
                        dataRow[prop.Name] = prop.GetValue(record, null);
                    }
                }
                dataRow.EndEdit();
                dataTable.Rows.Add(dataRow);
            }
            return dataTable;
        }
    }
}
