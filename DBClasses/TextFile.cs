/*
 * Read turns a Jet text connection string and a select statement into a DataTable. The folder and
 * options come from the connection string, and the file name and select list come from the SQL.
 * Then the file's Schema.ini section decides the format, the header and the typed columns. Records
 * are split as delimited or fixed-width strings, the header record is dropped, the column list is
 * padded to the widest record, and each picked field is converted through Value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace DBClasses
{
    //----------------------------------------------------------
    // Reads text files the way the Jet text driver does, which the
    // loaders name in their connection strings:
    //   Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<folder>;
    //   Extended Properties='text;FMT=Delimited|TabDelimited;HDR=Yes|No'
    // The folder is the database and "select <columns|*> from <file>"
    // names the file. A Schema.ini beside the file ([file] section:
    // Format=, ColNameHeader=, ColN=name type [Width n]) gives the
    // columns; else the header row names them; else F1..Fn.
    // Empty or unreadable values become DBNull.
    //----------------------------------------------------------
    internal static class TextFile
    {
        private class Column
        {
            public string Name;
            public Type Type = typeof(string);
            public int Width;
        }

        public static DataTable Read(string sql, string tableName, string connectionString)
        {
            DbConnectionStringBuilder cs = new DbConnectionStringBuilder { ConnectionString = connectionString };
            // Extended Properties splits on semicolons into case-insensitive keys, and a bare word
            // gets an empty value, which is why text is checked by presence;
            // text;FMT=TabDelimited;HDR=No gives the keys text, FMT and HDR.
            Dictionary<string, string> options = Pairs(cs.TryGetValue("Extended Properties", out object ext) ? ext.ToString() : "", ';');
            if (!options.ContainsKey("text"))
                throw new NotSupportedException("Only Jet text sources can be read: " + connectionString);
            string folder = cs["Data Source"].ToString();
            // The select list is taken lazily up to the first from, and the file is a bracketed
            // name or the next run of non-spaces; anything after it, such as a where clause, is
            // ignored.
            Match query = Regex.Match(sql, @"^\s*select\s+(?<cols>.+?)\s+from\s+(?<file>\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (!query.Success)
                throw new ArgumentException("Expected select ... from <file>: " + sql);
            // Brackets are stripped and # becomes a dot, so [items#txt] names items.txt.
            string fileName = query.Groups["file"].Value.Trim('[', ']').Replace('#', '.');
            string path = Find(folder, fileName) ?? throw new FileNotFoundException("Text file not found", Path.Combine(folder, fileName));

            // The section is looked up by the file's stored name; with no Schema.ini or no
            // matching section the dictionary is empty, and the connection-string options and the
            // header row decide.
            Dictionary<string, string> schema = Section(Find(folder, "Schema.ini"), Path.GetFileName(path));
            string format = schema.TryGetValue("Format", out string f) ? f : options.TryGetValue("FMT", out f) ? f : "Delimited";
            // Schema.ini wins over HDR; with neither, the first record is taken as a header.
            bool header = schema.TryGetValue("ColNameHeader", out string h) ? h.Equals("True", StringComparison.OrdinalIgnoreCase)
                : !options.TryGetValue("HDR", out h) || h.Equals("Yes", StringComparison.OrdinalIgnoreCase);
            // ColN keys are ordered by their number, so Col10 follows Col2, and gaps close up:
            // Col1 and Col3 become the first and second columns.
            List<Column> columns = schema.Where(k => Regex.IsMatch(k.Key, @"^Col\d+$", RegexOptions.IgnoreCase))
                .OrderBy(k => int.Parse(k.Key.Substring(3))).Select(k => ParseColumn(k.Value)).ToList();

            List<List<string>> records;
            using (StreamReader reader = new StreamReader(path))
            {
                records = format.Equals("FixedLength", StringComparison.OrdinalIgnoreCase)
                    ? FixedRecords(reader, columns).ToList()
                    : Records(reader, Delimiter(format)).ToList();
            }
            // The header record is dropped even when Schema.ini names the columns; its names are
            // used only when there are no ColN keys.
            if (header && records.Count > 0)
            {
                if (columns.Count == 0)
                    columns = records[0].Select(n => new Column { Name = n }).ToList();
                records.RemoveAt(0);
            }
            // Columns are padded to the widest record, and unnamed ones get F plus their one-based
            // position: two header names and a three-field record give a third column F3.
            int width = records.Select(r => r.Count).DefaultIfEmpty(0).Max();
            for (int i = 0; i < Math.Max(width, columns.Count); i++)
            {
                if (i >= columns.Count)
                    columns.Add(new Column());
                if (string.IsNullOrEmpty(columns[i].Name))
                    columns[i].Name = "F" + (i + 1);
            }

            List<int> picked = Pick(query.Groups["cols"].Value, columns);
            DataTable table = new DataTable(tableName);
            foreach (int i in picked)
            {
                string name = columns[i].Name;
                // A repeated name, from the file or from a column picked twice, gets a number:
                // Price, Price, Price become Price, Price1, Price2.
                for (int n = 1; table.Columns.Contains(name); n++)
                    name = columns[i].Name + n;
                table.Columns.Add(name, columns[i].Type);
            }
            foreach (List<string> record in records)
                table.Rows.Add(picked.Select(i => Value(i < record.Count ? record[i] : "", columns[i])).ToArray());
            return table;
        }

        // Column indexes in the order the select list names them; * takes all.
        private static List<int> Pick(string list, List<Column> columns)
        {
            if (list.Trim() == "*")
                return Enumerable.Range(0, columns.Count).ToList();
            return list.Split(',').Select(n => n.Trim().Trim('[', ']')).Select(n =>
            {
                // Names match case-insensitively against the first column of that name; an unknown
                // name throws rather than yielding an empty column.
                int i = columns.FindIndex(c => c.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
                return i >= 0 ? i : throw new ArgumentException("No column " + n + " in the text file");
            }).ToList();
        }

        // Col1=Name Type [Width n]; a name with spaces is quoted.
        private static Column ParseColumn(string spec)
        {
            // Col1="Item Name" Text Width 30 gives the name Item Name, a string type and width 30;
            // Col2=Price Currency gives a decimal column.
            Match m = Regex.Match(spec, @"^\s*(?:""(?<name>[^""]*)""|(?<name>\S+))(?:\s+(?<type>[A-Za-z]+))?(?:\s+Width\s+(?<width>\d+))?", RegexOptions.IgnoreCase);
            Column column = new Column { Name = m.Groups["name"].Value, Width = m.Groups["width"].Success ? int.Parse(m.Groups["width"].Value) : 0 };
            // Types not listed here, such as Text, leave the column a string; Long and Integer
            // both become Int32.
            switch (m.Groups["type"].Value.ToLowerInvariant())
            {
                case "bit": case "boolean": column.Type = typeof(bool); break;
                case "byte": column.Type = typeof(byte); break;
                case "short": column.Type = typeof(short); break;
                case "long": case "integer": case "int": column.Type = typeof(int); break;
                case "single": column.Type = typeof(float); break;
                case "double": case "float": column.Type = typeof(double); break;
                case "currency": case "decimal": column.Type = typeof(decimal); break;
                case "date": case "datetime": column.Type = typeof(DateTime); break;
            }
            return column;
        }

        private static object Value(string text, Column column)
        {
            // Trimming removes blank fields and fixed-width padding, so values made only of
            // whitespace also become DBNull.
            text = text.Trim();
            if (text.Length == 0)
                return DBNull.Value;
            if (column.Type == typeof(string))
                return column.Width > 0 && text.Length > column.Width ? text.Substring(0, column.Width) : text;
            try
            {
                // A boolean is false only for 0 or False in any case, so Yes, 1 and -1 are true;
                // other types are parsed with the invariant culture.
                object value = column.Type == typeof(bool) ? (object)(text != "0" && !text.Equals("False", StringComparison.OrdinalIgnoreCase)) : text;
                return Convert.ChangeType(value, column.Type, CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                // A value that cannot be converted becomes DBNull instead of failing the whole
                // read.
                return DBNull.Value;
            }
        }

        private static char Delimiter(string format)
        {
            Match m = Regex.Match(format, @"^Delimited\((.)\)$", RegexOptions.IgnoreCase);
            // Delimited(;) gives a semicolon, TabDelimited gives a tab, and any other format,
            // plain Delimited included, gives a comma.
            return m.Success ? m.Groups[1].Value[0] : format.Equals("TabDelimited", StringComparison.OrdinalIgnoreCase) ? '\t' : ',';
        }

        // Delimited records; a double-quoted field may hold delimiters, line breaks and "" for ".
        private static IEnumerable<List<string>> Records(TextReader reader, char delimiter)
        {
            List<string> record = new List<string>();
            StringBuilder field = new StringBuilder();
            bool quoted = false;
            int c;
            while ((c = reader.Read()) >= 0)
            {
                // A quote opens a quoted field only as the field's first character; inside, a
                // doubled quote adds one quote and a single one closes the field, so "a,b","say
                // ""hi""" yields a,b and say "hi".
                if (quoted)
                {
                    if (c != '"')
                        field.Append((char)c);
                    else if (reader.Peek() == '"')
                        field.Append((char)reader.Read());
                    else
                        quoted = false;
                }
                else if (c == '"' && field.Length == 0)
                    quoted = true;
                else if (c == delimiter)
                {
                    record.Add(field.ToString());
                    field.Clear();
                }
                else if (c == '\r' || c == '\n')
                {
                    // CRLF counts as one break; a lone CR or LF also ends the record.
                    if (c == '\r' && reader.Peek() == '\n')
                        reader.Read();
                    record.Add(field.ToString());
                    field.Clear();
                    // A blank line, which is one empty field, is skipped; a line of delimiters
                    // alone still makes a record of empty fields.
                    if (record.Count > 1 || record[0].Length > 0)
                        yield return record;
                    record = new List<string>();
                }
                else
                    field.Append((char)c);
            }
            // The last record is kept when the file does not end with a line break; after a final
            // break both the record and the field are empty and nothing more is yielded.
            if (record.Count > 0 || field.Length > 0)
            {
                record.Add(field.ToString());
                yield return record;
            }
        }

        private static IEnumerable<List<string>> FixedRecords(TextReader reader, List<Column> columns)
        {
            string line;
            // Blank lines are skipped. Each column takes Width characters from where the previous
            // column ended, a line too short for a column gives it an empty string, and text past
            // the last width is ignored; without ColN keys every record is empty.
            while ((line = reader.ReadLine()) != null)
            {
                if (line.Trim().Length == 0)
                    continue;
                List<string> record = new List<string>();
                int start = 0;
                foreach (Column column in columns)
                {
                    record.Add(start < line.Length ? line.Substring(start, Math.Min(column.Width, line.Length - start)) : "");
                    start += column.Width;
                }
                yield return record;
            }
        }

        // The keys of the Schema.ini section named after the file; empty without one.
        private static Dictionary<string, string> Section(string ini, string fileName)
        {
            IEnumerable<string> lines = ini == null ? new string[0] : File.ReadAllLines(ini).Select(l => l.Trim());
            // The section runs from the line [file name] to the next line starting with [, leaving
            // out lines that start with ;.
            string section = string.Join("\n", lines.SkipWhile(l => !l.Equals("[" + fileName + "]", StringComparison.OrdinalIgnoreCase))
                .Skip(1).TakeWhile(l => !l.StartsWith("[")).Where(l => !l.StartsWith(";")));
            return Pairs(section, '\n');
        }

        private static Dictionary<string, string> Pairs(string text, char separator)
        {
            Dictionary<string, string> pairs = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string part in text.Split(separator).Select(p => p.Trim()).Where(p => p.Length > 0))
            {
                int eq = part.IndexOf('=');
                // A part without = becomes a key with an empty value; a repeated key keeps its
                // last value.
                pairs[eq < 0 ? part : part.Substring(0, eq).Trim()] = eq < 0 ? "" : part.Substring(eq + 1).Trim();
            }
            return pairs;
        }

        // The file of that name in the folder, in whatever case it is stored.
        private static string Find(string folder, string name)
        {
            // Only the folder itself is searched, not its subfolders.
            return Directory.GetFiles(folder).FirstOrDefault(f => Path.GetFileName(f).Equals(name, StringComparison.OrdinalIgnoreCase));
        }
    }
}
