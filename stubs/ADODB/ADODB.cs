// Stand-in for Microsoft ActiveX Data Objects (ADODB), a COM library these machines lack.
// It runs the SQL it is given on a SQLite database through Microsoft.Data.Sqlite, and holds
// only the members that the program and the print library call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using Microsoft.Data.Sqlite;

namespace ADODB
{
    /// <summary>
    /// Mimics ADODB over SQLite: a Command's Execute or Recordset.Open reads every row of the query
    /// into memory at once, and Fields and Field then read from that copy by position.
    /// </summary>
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1 }

    public enum LockTypeEnum { adLockUnspecified = -1, adLockReadOnly = 1 }

    public enum DataTypeEnum { adInteger = 3, adVarWChar = 202 }

    public enum ParameterDirectionEnum { adParamInput = 1 }

    public class Connection
    {
        static Connection() { SQLitePCL.Batteries.Init(); }

        internal SqliteConnection Sqlite;

        /// <summary>Opens the database named by the Data Source of an ADO connection string.</summary>
        public void Open(string ConnectionString, string UserID = "", string Password = "", int Options = -1)
        {
            var ado = new DbConnectionStringBuilder { ConnectionString = ConnectionString };
            Sqlite = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = (string)ado["Data Source"], Pooling = false }.ToString());
            Sqlite.Open();
        }

        public void Close()
        {
            Sqlite?.Dispose();
            Sqlite = null;
        }
    }

    public class Parameter
    {
        public object Value;
    }

    public class Parameters
    {
        internal readonly List<Parameter> Items = new List<Parameter>();

        public void Append(Parameter Object) { Items.Add(Object); }
    }

    public class Command
    {
        public Connection ActiveConnection;
        public string CommandText;
        public readonly Parameters Parameters = new Parameters();

        /// <summary>
        /// Name, Type, Direction and Size are ignored in this stub, unlike ADO, which types the
        /// parameter by them; only the value is bound, and SQLite takes its type from the value.
        /// </summary>
        public Parameter CreateParameter(string Name, DataTypeEnum Type, ParameterDirectionEnum Direction, int Size, object Value)
        {
            return new Parameter { Value = Value };
        }

        /// <summary>Runs CommandText with the appended parameters bound to its ? marks in order.</summary>
        public Recordset Execute()
        {
            var rs = new Recordset();
            rs.Load(ActiveConnection, CommandText, Parameters.Items);
            return rs;
        }
    }

    /// <summary>All rows of a query, read at Open; EOF is True past the last row and on a closed recordset.</summary>
    public class Recordset
    {
        private List<object[]> rows;
        private string[] names;
        private string[] types;
        private int position;

        /// <summary>
        /// CursorType, LockType and Options are ignored in this stub; every recordset is a full
        /// in-memory copy, whatever cursor ADO would have opened.
        /// </summary>
        public void Open(object Source, object ActiveConnection, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            Load((Connection)ActiveConnection, (string)Source, new List<Parameter>());
        }

        internal void Load(Connection connection, string sql, List<Parameter> parameters)
        {
            rows = null;
            using (var cmd = connection.Sqlite.CreateCommand())
            {
                cmd.CommandText = NumberMarks(sql);
                for (int i = 0; i < parameters.Count; i++)
                    cmd.Parameters.AddWithValue("?" + (i + 1), parameters[i].Value ?? DBNull.Value);
                using (var reader = cmd.ExecuteReader())
                {
                    names = new string[reader.FieldCount];
                    types = new string[reader.FieldCount];
                    for (int i = 0; i < names.Length; i++)
                    {
                        names[i] = reader.GetName(i);
                        types[i] = reader.GetDataTypeName(i);
                    }
                    var read = new List<object[]>();
                    while (reader.Read())
                    {
                        var row = new object[names.Length];
                        reader.GetValues(row);
                        read.Add(row);
                    }
                    rows = read;
                }
            }
            position = 0;
        }

        /// <summary>Numbers ADO's positional ? marks (outside quotes) as ?1, ?2, ... for SQLite to bind.</summary>
        private static string NumberMarks(string sql)
        {
            var numbered = new System.Text.StringBuilder();
            bool quoted = false;
            int count = 0;
            foreach (char c in sql)
            {
                if (c == '\'') quoted = !quoted;
                numbered.Append(c == '?' && !quoted ? "?" + ++count : c.ToString());
            }
            return numbered.ToString();
        }

        /// <summary>
        /// A closed recordset reports EOF as true here, where ADO raises an error for any use of a
        /// closed object.
        /// </summary>
        public bool EOF { get { return rows == null || position >= rows.Count; } }

        public void MoveNext() { position++; }

        public void Close() { rows = null; }

        public Fields Fields { get { return new Fields(this); } }

        internal int Count { get { return names.Length; } }

        internal string Name(int index) { return names[index]; }

        internal int IndexOf(string name)
        {
            int i = Array.FindIndex(names, n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new IndexOutOfRangeException("Item cannot be found in the collection: " + name);
            return i;
        }

        /// <summary>The value as ADO gives it: DBNull for NULL, a Boolean for a BOOLEAN column.</summary>
        internal object Value(int index)
        {
            if (EOF) throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            object value = rows[position][index];
            if (value is DBNull || !string.Equals(types[index], "BOOLEAN", StringComparison.OrdinalIgnoreCase)) return value;
            if (value is string text) return text == "1" || string.Equals(text, "True", StringComparison.OrdinalIgnoreCase);
            return Convert.ToInt64(value) != 0;
        }
    }

    public class Fields : IEnumerable
    {
        private readonly Recordset owner;

        internal Fields(Recordset owner) { this.owner = owner; }

        public Field this[object Index]
        {
            get { return new Field(owner, Index is string name ? owner.IndexOf(name) : Convert.ToInt32(Index)); }
        }

        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < owner.Count; i++) yield return new Field(owner, i);
        }
    }

    public class Field
    {
        private readonly Recordset owner;
        private readonly int index;

        internal Field(Recordset owner, int index)
        {
            this.owner = owner;
            this.index = index;
        }

        public string Name { get { return owner.Name(index); } }

        public object Value { get { return owner.Value(index); } }
    }
}
