// Stand-in for the ADODB COM data library (there is no COM here): it hands the program's SQL on
// to SQLite through Mono.Data.Sqlite. The given SQL is Access (Jet) SQL, whose #m/d/yyyy# date
// literals become ISO dates, the form in which the sample databases keep their dates.
using System.Data;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace ADODB
{
    public enum CursorTypeEnum { adOpenKeyset = 1 }
    public enum LockTypeEnum { adLockReadOnly = 1 }
    public enum ObjectStateEnum { adStateOpen = 1 }

    public class Connection
    {
        private SqliteConnection sqlite;

        // As with Jet, a database file that does not exist is an error, not a new empty database.
        public void Open(string ConnectionString)
        {
            sqlite = new SqliteConnection(ConnectionString + ";FailIfMissing=True");
            sqlite.Open();
        }

        // Runs the query with its values in place of the ? placeholders, in order.
        internal DataTable Query(string sql, object[] parameters, out int recordsAffected)
        {
            sql = Regex.Replace(sql, @"#(\d{1,2})/(\d{1,2})/(\d{4})#",
                m => string.Format("'{0}-{1:00}-{2:00}'", m.Groups[3].Value, int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value)));
            using (var command = new SqliteCommand(sql, sqlite))
            {
                foreach (var value in parameters)
                    command.Parameters.Add(new SqliteParameter { Value = value });
                var table = new DataTable();
                using (var reader = command.ExecuteReader())
                {
                    table.Load(reader);
                    recordsAffected = reader.RecordsAffected;
                }
                return table;
            }
        }
    }

    public class Command
    {
        public Connection ActiveConnection { get; set; }
        public string CommandText { get; set; }

        public Recordset Execute(out object RecordsAffected, ref object Parameters, int Options = -1)
        {
            var rows = ActiveConnection.Query(CommandText, (object[])Parameters, out int affected);
            RecordsAffected = affected;
            return new Recordset { rows = rows };
        }
    }

    // A keyset cursor: every row is read when the recordset opens, so RecordCount is known.
    public class Recordset
    {
        internal DataTable rows;
        private int position;

        public void Open(object Source, object ActiveConnection, CursorTypeEnum CursorType, LockTypeEnum LockType)
        {
            rows = ((Connection)ActiveConnection).Query((string)Source, new object[0], out _);
            position = 0;
        }

        public bool EOF => position >= rows.Rows.Count;
        public int RecordCount => rows.Rows.Count;
        public int State => rows == null ? 0 : (int)ObjectStateEnum.adStateOpen;
        public Fields Fields => new Fields(rows.Rows[position]);
        public void MoveNext() => position++;
        public void Close() => rows = null;
    }

    public class Fields
    {
        private readonly DataRow row;
        internal Fields(DataRow row) { this.row = row; }
        public Field this[string Index] => new Field(row[Index]);
    }

    // Value is DBNull for a null column, as in ADO.
    public class Field
    {
        internal Field(object value) { Value = value; }
        public object Value { get; }
    }
}
