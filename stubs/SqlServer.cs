// Stand-in for SQL Server's host API, which only SQL Server itself provides to the assemblies it
// loads: the procedure attribute, and the in-process context whose commands run on the context
// connection and whose pipe sends messages and result sets to the caller. Here the context
// connection is an in-memory SQLite database, and the pipe writes to the console.
using System;
using System.Data;
using System.Data.Common;
using System.Linq;
using Microsoft.Data.Sqlite;

namespace Microsoft.SqlServer.Server
{
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class SqlProcedureAttribute : Attribute
    {
    }
}

namespace System.Data.SqlServer
{
    public static class SqlContext
    {
        public static SqlPipe GetPipe() => new SqlPipe();

        public static SqlCommand GetCommand() => new SqlCommand();
    }

    public class SqlCommand
    {
        public string CommandText { get; set; }

        public SqlDataReader ExecuteReader()
        {
            var connection = new SqliteConnection("Data Source=:memory:");
            connection.Open();
            var command = connection.CreateCommand();
            command.CommandText = CommandText;
            return new SqlDataReader(command.ExecuteReader(CommandBehavior.CloseConnection));
        }
    }

    public class SqlDataReader
    {
        internal readonly DbDataReader Rows;

        internal SqlDataReader(DbDataReader rows) => Rows = rows;

        public void Close() => Rows.Close();
    }

    public class SqlPipe
    {
        public void Send(string message) => Console.WriteLine(message);

        public void Execute(SqlCommand command)
        {
            var reader = command.ExecuteReader();
            Send(reader);
            reader.Close();
        }

        public void Send(SqlDataReader reader)
        {
            var rows = reader.Rows;
            var columns = Enumerable.Range(0, rows.FieldCount);
            Console.WriteLine(string.Join("\t", columns.Select(rows.GetName)));
            while (rows.Read())
                Console.WriteLine(string.Join("\t", columns.Select(rows.GetValue)));
        }
    }
}
