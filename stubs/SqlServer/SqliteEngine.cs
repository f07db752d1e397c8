// Stand-in for SQL Server: runs the project's T-SQL on an in-memory SQLite database (Mono's
// Mono.Data.Sqlite provider) after the few rewrites it needs: TOP n, INSERT without INTO and the
// UPDATE-else-INSERT upsert in a transaction.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace SqlServer
{
    /// <summary>What one statement gave: its columns and rows (none for a statement that returns no rows) and
    /// the rows it affected or returned.</summary>
    public class StatementResult
    {
        public List<string> Columns = new List<string>();
        public List<object[]> Rows = new List<object[]>();
        public bool IsQuery;
        public int Count;
    }

    public class SqliteEngine
    {
        static readonly Regex Upsert = new Regex(@"^\s*SET\s+TRANSACTION\s+ISOLATION\s+LEVEL\s+\w+\s*;\s*BEGIN\s+TRANSACTION\s*;\s*(?<update>UPDATE\s.+?)\s+IF\s+@@ROWCOUNT\s*=\s*0\s+BEGIN\s+(?<insert>INSERT\s.+?)\s+END\s+COMMIT\s+TRANSACTION\s*;?\s*$",
            RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex Top = new Regex(@"^(\s*SELECT\s+(DISTINCT\s+)?)TOP\s+(?<n>\d+)\s+(?<rest>.*?);?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex InsertWithoutInto = new Regex(@"^\s*INSERT\s+(?!INTO\b)", RegexOptions.IgnoreCase);
        static readonly Regex ParameterNames = new Regex(@"@\w+");

        readonly DbProviderFactory sqlite = DbProviderFactories.GetFactory("Mono.Data.Sqlite");
        readonly DbConnection connection;

        public SqliteEngine(string seedFile)
        {
            connection = sqlite.CreateConnection();
            connection.ConnectionString = "Data Source=:memory:";
            connection.Open();
            // Data lives only in this in-memory SQLite database, seeded from the file at each
            // start and lost when the process ends, while SQL Server keeps its databases on disk.
            foreach (var statement in File.ReadAllText(seedFile).Split(';').Select(s => Regex.Replace(s, "--.*", "").Trim()).Where(s => s.Length > 0))
                Run(statement, new Dictionary<string, object>());
        }

        /// <summary>Runs a batch (or the statement of an sp_executesql call) with its parameters.</summary>
        public List<StatementResult> Execute(string sql, IDictionary<string, object> parameters)
        {
            lock (connection)
            {
                var upsert = Upsert.Match(sql);
                if (!upsert.Success) return new List<StatementResult> { Run(Rewrite(sql), parameters) };

                using (var transaction = connection.BeginTransaction())
                {
                    var results = new List<StatementResult> { Run(Rewrite(upsert.Groups["update"].Value), parameters, transaction) };
                    // The isolation level the batch names is matched but never applied, unlike SQL
                    // Server, which sets it for the transaction.
                    if (results[0].Count == 0) results.Add(Run(Rewrite(upsert.Groups["insert"].Value), parameters, transaction));
                    transaction.Commit();
                    return results;
                }
            }
        }

        static string Rewrite(string sql)
        {
            var top = Top.Match(sql);
            if (top.Success) sql = top.Groups[1].Value + top.Groups["rest"].Value + " LIMIT " + top.Groups["n"].Value;
            return InsertWithoutInto.Replace(sql, "INSERT INTO ");
        }

        StatementResult Run(string sql, IDictionary<string, object> parameters, DbTransaction transaction = null)
        {
            using (var command = connection.CreateCommand())
            {
                command.CommandText = sql;
                command.Transaction = transaction;
                foreach (string name in ParameterNames.Matches(sql).Cast<Match>().Select(m => m.Value).Distinct(StringComparer.OrdinalIgnoreCase))
                {
                    var parameter = command.CreateParameter();
                    parameter.ParameterName = name;
                    parameter.Value = parameters.TryGetValue(name, out var value) ? value : throw new InvalidOperationException("Must declare the scalar variable \"" + name + "\".");
                    command.Parameters.Add(parameter);
                }
                var result = new StatementResult();
                // Only text that starts with SELECT is read for rows, while SQL Server returns a
                // result set from any statement that yields one.
                if (!Regex.IsMatch(sql, @"^\s*SELECT\b", RegexOptions.IgnoreCase))
                {
                    result.Count = command.ExecuteNonQuery();
                    return result;
                }
                result.IsQuery = true;
                using (var reader = command.ExecuteReader())
                {
                    for (int i = 0; i < reader.FieldCount; i++) result.Columns.Add(reader.GetName(i));
                    while (reader.Read())
                    {
                        var row = new object[reader.FieldCount];
                        reader.GetValues(row);
                        result.Rows.Add(row);
                    }
                }
                result.Count = result.Rows.Count;
                return result;
            }
        }
    }
}
