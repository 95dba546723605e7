// Stand-in for Oracle's ODP.NET client (Oracle.DataAccess.Client), holding only the members that
// the four payroll loaders call. Every call is handed on to PostgreSQL through Npgsql. The data
// source, user and password of the loaders' connection strings are not used: the environment
// variable PAYROLL_DB gives the PostgreSQL connection, by default the payroll database on localhost.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using Npgsql;
using NpgsqlTypes;

namespace Oracle.DataAccess.Client
{
    public enum OracleDbType { Date, Decimal, Varchar2 }

    public class OracleConnection : IDisposable
    {
        internal readonly NpgsqlConnection Pg = new NpgsqlConnection(
            Environment.GetEnvironmentVariable("PAYROLL_DB") ?? "Host=localhost;Username=postgres;Database=payroll");

        public OracleConnection(string connectionString) { }

        public void Open() { OracleException.Run(() => { Pg.Open(); return 0; }); }

        public OracleTransaction BeginTransaction()
        {
            return new OracleTransaction(OracleException.Run(() => Pg.BeginTransaction()));
        }

        public void Close() { Pg.Close(); }

        public void Dispose() { Pg.Dispose(); }
    }

    public class OracleTransaction
    {
        readonly NpgsqlTransaction pg;

        internal OracleTransaction(NpgsqlTransaction pg) { this.pg = pg; }

        public void Commit() { OracleException.Run(() => { pg.Commit(); return 0; }); }

        public void Rollback() { OracleException.Run(() => { pg.Rollback(); return 0; }); }
    }

    public class OracleParameter
    {
        internal readonly string Name;
        internal readonly OracleDbType Type;

        internal OracleParameter(string name, OracleDbType type) { Name = name; Type = type; }

        public object Value { get; set; }
    }

    public class OracleParameterCollection : List<OracleParameter>
    {
        public OracleParameter Add(string name, OracleDbType type)
        {
            var parameter = new OracleParameter(name, type);
            Add(parameter);
            return parameter;
        }
    }

    public class OracleCommand : IDisposable
    {
        public OracleCommand() { }

        public OracleCommand(string commandText, OracleConnection connection)
        {
            CommandText = commandText;
            Connection = connection;
        }

        public string CommandText { get; set; }
        public CommandType CommandType { get; set; }
        public OracleConnection Connection { get; set; }
        public int ArrayBindCount { get; set; }
        public OracleParameterCollection Parameters { get; } = new OracleParameterCollection();

        /// <summary>
        /// A stored procedure is called with all parameters by position, once for each row when
        /// ArrayBindCount is set. A text command is an anonymous block: its calls run in order, each
        /// :N bound to the parameter named N. Returns the rows that the routines report added.
        /// </summary>
        public int ExecuteNonQuery()
        {
            // ODP.NET sends the text of an anonymous block to the server as it stands. Here the
            // block is split up with a regular expression instead, so only calls of the form
            // name(:A, :B) run. Each :N must match exactly one parameter, or Single throws.
            // Anything else in the block is not executed.
            var calls = new List<KeyValuePair<string, OracleParameter[]>>();
            if (CommandType == CommandType.StoredProcedure)
                calls.Add(new KeyValuePair<string, OracleParameter[]>(CommandText, Parameters.ToArray()));
            else
                foreach (Match call in Regex.Matches(CommandText, @"([\w.]+)\s*\(([^)]*)\)"))
                    calls.Add(new KeyValuePair<string, OracleParameter[]>(call.Groups[1].Value,
                        call.Groups[2].Value.Split(',').Select(arg => Parameters.Single(p => ":" + p.Name == arg.Trim())).ToArray()));

            int rows = 0;
            for (int row = 0; row < Math.Max(ArrayBindCount, 1); row++)
                foreach (var call in calls)
                    rows += Call(call.Key, call.Value, ArrayBindCount > 0 ? row : -1);
            return rows;
        }

        int Call(string routine, OracleParameter[] args, int row)
        {
            var placeholders = args.Select((arg, i) => "$" + (i + 1));
            using (var pg = new NpgsqlCommand("SELECT " + routine + "(" + string.Join(", ", placeholders) + ")", Connection.Pg))
            {
                foreach (var arg in args)
                    pg.Parameters.Add(new NpgsqlParameter
                    {
                        NpgsqlDbType = arg.Type == OracleDbType.Decimal ? NpgsqlDbType.Numeric
                            : arg.Type == OracleDbType.Varchar2 ? NpgsqlDbType.Varchar : NpgsqlDbType.Timestamp,
                        Value = (row < 0 ? arg.Value : ((Array)arg.Value).GetValue(row)) ?? DBNull.Value
                    });
                return Convert.ToInt32(OracleException.Run(() => pg.ExecuteScalar()));
            }
        }

        /// <summary>
        /// The Oracle command releases its resources here, but this stub's Dispose does nothing.
        /// </summary>
        public void Dispose() { }
    }

    public class OracleError
    {
        internal OracleError(string message) { Message = message; }

        public string Message { get; }
    }

    public class OracleException : Exception
    {
        OracleException(NpgsqlException error) : base(Text(error), error)
        {
            Errors = new List<OracleError> { new OracleError(Message) };
        }

        static string Text(NpgsqlException error)
        {
            var server = error as PostgresException;
            // ODP.NET messages start with an ORA- error number, while here they start with the
            // PostgreSQL SQLSTATE, such as 23505 for a duplicate key.
            return server == null ? error.Message : server.SqlState + ": " + server.MessageText;
        }

        public List<OracleError> Errors { get; }

        internal static T Run<T>(Func<T> call)
        {
            try { return call(); }
            catch (NpgsqlException error) { throw new OracleException(error); }
        }
    }
}
