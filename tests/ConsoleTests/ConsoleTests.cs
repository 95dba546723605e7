/*
 * Starts each example program as a separate mono process and checks what it writes to standard
 * output. For the loaders, it also checks the rows they leave in the payroll database. Query opens
 * a new connection on every call and flattens the result into one string, so tests can compare
 * database contents with a single string equality. Run passes the same PAYROLL_DB value to the
 * child process so the program writes where the tests read, or it passes a different connection to
 * make the program fail.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using Npgsql;
using Xunit;

namespace ConsoleTests
{
    /// <summary>
    /// Runs each C# console program in its own process, as a user does. The loaders run against the
    /// payroll database (PAYROLL_DB, as for the loaders), and what they left there is read back. One
    /// class, so that the runs never overlap; each test starts and ends without department 80 and its
    /// staff.
    /// </summary>
    public class ConsoleTests : IDisposable
    {
        static readonly string Database = Environment.GetEnvironmentVariable("PAYROLL_DB") ?? "Host=localhost;Username=postgres;Database=payroll";
        /// <summary>
        /// Ordering by empno keeps the joined rows in a fixed order, so the expected string in the
        /// loader test stays stable.
        /// </summary>
        const string Staff = "SELECT dname, loc, empno, ename, job, mgr, sal FROM dept JOIN emp USING (deptno) WHERE deptno = 80 ORDER BY empno";

        public ConsoleTests() { Dispose(); }

        public void Dispose()
        {
            // This also removes the 'TAKEN' employee 8003 that the rollback test inserts into
            // department 10.
            Query("DELETE FROM emp WHERE empno BETWEEN 8001 AND 8003; DELETE FROM dept WHERE deptno = 80");
        }

        static string Query(string sql)
        {
            var rows = new List<string>();
            using (var cn = new NpgsqlConnection(Database))
            {
                cn.Open();
                using (var reader = new NpgsqlCommand(sql, cn).ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(i => reader[i])));
            }
            // Fields are joined with spaces and rows with ", ", so rows (8001, NEWMAN) and (8002,
            // HOWARD) give "8001 NEWMAN, 8002 HOWARD". No rows give "", which the rollback test
            // compares against.
            return string.Join(", ", rows);
        }

        static string Run(string exe, string connection = null)
        {
            // Only standard output is redirected, and ReadToEnd returns only once the program has
            // closed it, so each run finishes before its output is checked.
            var start = new ProcessStartInfo("mono", exe) { UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["PAYROLL_DB"] = connection ?? Database;
            using (var program = Process.Start(start))
                return program.StandardOutput.ReadToEnd();
        }

        [Fact]
        public void PlugInExampleShowsTheMenuTextAndPrintsTheStatusThatThePlugInSends()
        {
            Assert.Equal("Menu: Say Hello\nStatus: Hello from the plug-in\n", Run("PlugInExample.exe"));
        }

        [Theory]
        [InlineData("AnonBlock.exe", "Param 26 value 80", "4 rows added")]
        [InlineData("MultiParm.exe", "1 dept added", "3 emps added")]
        public void LoaderAddsTheDepartmentAndStaffOnceAndASecondRunChangesNothing(string exe, string firstLine, string lastLine)
        {
            string output = Run(exe);
            Assert.Contains(firstLine, output);
            Assert.Contains(lastLine, output);
            string loaded = Query(Staff);
            Assert.Equal("Research Portland 8001 NEWMAN MANAGER 7839 4000, Research Portland 8002 HOWARD PRGRAMMER 8001 3600, Research Portland 8003 FINE SCIENTIST 8001 3800", loaded);

            // The second run must stop at PostgreSQL's unique violation, 23505. The unchanged
            // query result then shows that nothing from that run was kept.
            Assert.Matches("Error 23505: duplicate key .* occured", Run(exe));
            Assert.Equal(loaded, Query(Staff));
        }

        [Theory]
        [InlineData("AnonBlock.exe")]
        [InlineData("MultiParm.exe")]
        public void AFailingLastEmployeeRollsBackTheWholeLoadAndAMissingDatabaseIsReported(string exe)
        {
            // With 8003 already taken, the department and the first two employees go in before the
            // last insert fails. The empty query after the run proves they were all rolled back.
            Query("INSERT INTO emp (empno, ename, deptno) VALUES (8003, 'TAKEN', 10)");
            Assert.Matches("Error 23505: duplicate key .* occured", Run(exe));
            Assert.Equal("", Query("SELECT deptno FROM dept WHERE deptno = 80 UNION ALL SELECT empno FROM emp WHERE empno IN (8001, 8002)"));

            // SQLSTATE 3D000 is what PostgreSQL reports for a database that does not exist, so
            // this checks that a failed connect is also printed as an error.
            Assert.Matches("Error 3D000: .* occured", Run(exe, "Host=localhost;Username=postgres;Database=missing"));
        }
    }
}
