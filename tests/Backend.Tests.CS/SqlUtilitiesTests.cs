/*
 * Runs the SQL and utility helpers and checks their results. It covers merging a where clause,
 * removing order-by and building a count query, formatting literals, turning JSON and rows into
 * tables and typed objects, a download-link token round trip, and log-level filtering. Each test
 * calls the static helpers directly and asserts on the strings or objects they return. Only the
 * logging test touches shared state; it sets an environment variable and Util.LogLevel and
 * restores both afterwards.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Web;
using OBRIVIA.Utilities;
using OBRIVIA.Utilities.General;
using OBRIVIA.Utilities.SQL;
using Xunit;

namespace Backend.Tests
{
    public class SqlUtilitiesTests : ProgramTest
    {
        [Fact]
        public void AddWhereJoinsTheConditionBeforeTheOrderBy()
        {
            Assert.Equal("SELECT * FROM t WHERE x=1 ORDER BY a",
                Squeeze(SQLUtilities.AddWhere("SELECT * FROM t ORDER BY a", "x=1")));
            string both = Squeeze(SQLUtilities.AddWhere("SELECT * FROM t WHERE a=1 OR b=2 ORDER BY a", "x=1"));
            // The pattern allows any nesting of parentheses around the existing condition. It
            // still requires that the OR condition be grouped and then joined with AND to the new
            // one. Without that grouping, "a=1 OR b=2 AND x=1" would bind the AND more tightly.
            Assert.Matches(@"WHERE \(+ ?a=1 OR b=2 ?\)+ AND \(x=1\)\)? ORDER BY a$", both);
            // The existing condition x=10 contains the text x=1, yet the new condition must still
            // be added as its own group.
            Assert.EndsWith("x=10) AND (x=1))", Squeeze(SQLUtilities.AddWhere("SELECT * FROM t WHERE x=10", "x=1")));
        }

        [Fact]
        public void OrderByIsRemovedAndCountIsBuilt()
        {
            Assert.Equal("SELECT a FROM t", SQLUtilities.RemoveOrderBy("SELECT a FROM t ORDER BY a desc").Trim());
            string count = SQLUtilities.BuildCount("SELECT a FROM t WHERE a=1");
            Assert.Contains("count(", count.ToLower());
            Assert.Contains("FROM t WHERE a=1", count);
        }

        [Fact]
        public void FormatFieldQuotesTextAndEscapesQuotes()
        {
            // By default the text literal gets the N prefix, and the embedded quote is doubled.
            Assert.Equal("N'O''Neil'", SQLUtilities.FormatField(DbType.String, "O'Neil"));
            // With the arguments true, false the N prefix is left off, but the quote is still
            // doubled.
            Assert.Equal("'O''Neil'", SQLUtilities.FormatField(DbType.String, "O'Neil", true, false));
            Assert.Equal("NULL", SQLUtilities.FormatField(DbType.String, (object)null).ToUpper());
            Assert.Equal("12", SQLUtilities.FormatField(DbType.Int32, (object)12));
        }

        [Fact]
        public void JsonBecomesATableWithNullsForBlanks()
        {
            DataTable dt = SQLUtilities.JSONToDatatable("[{\"id\":1,\"name\":\"a\"},{\"id\":2,\"name\":\"\"}]");
            Assert.Equal(2, dt.Rows.Count);
            Assert.Equal("a", dt.Rows[0]["name"]);
            // A blank string value is stored as DBNull rather than as an empty string.
            Assert.Equal(System.DBNull.Value, dt.Rows[1]["name"]);
            Assert.Throws<System.InvalidOperationException>(() => SQLUtilities.JSONToDatatable("not json"));
        }

        [Fact]
        public void DownloadTokenReadsBackItsDocument()
        {
            var doc = new Download { Path = "/files/a b.pdf", DeleteAfterDownload = true };
            string link = doc.GetLink();
            // The query string from the '?' onward is parsed to pull out the Token parameter. The
            // path with its space and the delete flag must both survive the round trip.
            string token = HttpUtility.ParseQueryString(link.Substring(link.IndexOf('?'))).Get("Token");
            Download back = Download.GetDocumentFromToken(token);
            Assert.Equal("/files/a b.pdf", back.Path);
            Assert.True(back.DeleteAfterDownload);
        }

        [Fact]
        public void RowsBecomeTypedObjectsAndColumnsWithoutAPropertyAreLeftOut()
        {
            var dt = new DataTable();
            dt.Columns.Add("Name");
            dt.Columns.Add("Other");
            dt.Rows.Add("a", "x");
            // The Other column has no matching property on Named, yet conversion still succeeds.
            Assert.Equal("a", SQLUtilities.DataTableToTypedList<Named>(dt)[0].Name);
        }

        [Fact]
        public void ALogLevelKeepsItsEntriesAndTheGraverOnes()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            string level = Util.LogLevel;
            // Mono's event log writes to files under the given local folder, so the test can read
            // the entries back.
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + folder);
            try
            {
                // At the warning level, errors are kept and information entries are dropped.
                Util.LogLevel = "warning";
                Util.LogError("failed " + folder, "BackendTests");
                Util.LogInformation("started " + folder, "BackendTests");
                string logged = string.Concat(Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Select(File.ReadAllText));
                Assert.Contains("failed " + folder, logged);
                Assert.DoesNotContain("started " + folder, logged);
            }
            finally
            {
                // Both the variable and the level are restored so that later tests run with the
                // original logging setup.
                Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", null);
                Util.LogLevel = level;
                if (Directory.Exists(folder)) Directory.Delete(folder, true);
            }
        }

        private class Named
        {
            public string Name { get; set; }
        }

        /// <summary>
        /// Whitespace runs are collapsed so the assertions do not depend on the spacing the helpers
        /// emit.
        /// </summary>
        private static string Squeeze(string s) => System.Text.RegularExpressions.Regex.Replace(s, @"\s+", " ").Trim();
    }
}
