// The rows of a report of the Crystal Reports stand-in (see ReportDocument.cs), read from its data source.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using CrystalDecisions.CrystalReports.Engine;
using CommandTable = CrystalDecisions.ReportAppServer.DataDefModel.CommandTable;
using TableLink = CrystalDecisions.ReportAppServer.DataDefModel.TableLink;
using CrystalDecisions.Shared;
using Table = CrystalDecisions.CrystalReports.Engine.Table;

namespace CrystalDecisions
{
    /// <summary>What one report or subreport shows.</summary>
    internal sealed class ReportSection
    {
        public string Title;
        public List<KeyValuePair<string, object>> Parameters = new List<KeyValuePair<string, object>>();
        public List<string> Headings = new List<string>();
        public List<object[]> Rows = new List<object[]>();
    }

    internal static class ReportQuery
    {
        /// <summary>The provider the stand-in reaches every report's data with.</summary>
        internal const string Provider = "MySql.Data.MySqlClient";

        /// <summary>
        /// Every report is reached through the MySql.Data provider, whatever database driver it was
        /// designed with. The real engine connects through the driver the report's connection
        /// names.
        /// </summary>
        private static DbProviderFactory Factory => DbProviderFactories.GetFactory(Provider);

        internal static string Quote(string name) => Factory.CreateCommandBuilder().QuoteIdentifier(name);

        /// <summary>The SQL of a table's own rows: its command, else all of the table.</summary>
        internal static string TableSql(Table table) => table.CommandSql ?? "SELECT * FROM " + Quote(table.Name);

        internal static ReportSection Read(ReportDocument report)
        {
            ReportLayout layout = report.Layout;
            // Only the first table's rows are read, joined in Select to any command tables. A real
            // report can draw on several tables linked to each other.
            Table table = report.Database.Tables[0];
            ConnectionInfo logon = table.LogOnInfo.ConnectionInfo;
            if (string.IsNullOrEmpty(logon.ServerName))
                throw new InvalidOperationException("The report " + layout.Title + " has no database logon.");

            var section = new ReportSection { Title = layout.Title };
            foreach (LayoutColumn column in layout.Columns)
                section.Headings.Add(column.Heading ?? column.Field);
            foreach (ParameterField field in report.ParameterFields.Items)
                section.Parameters.Add(new KeyValuePair<string, object>(field.Name, SelectionFormula.CurrentValue(field)));

            DbProviderFactory factory = Factory;
            DbConnectionStringBuilder builder = factory.CreateConnectionStringBuilder();
            builder["Data Source"] = logon.ServerName;
            builder["Initial Catalog"] = logon.DatabaseName;
            builder["User ID"] = logon.UserID;
            builder["Password"] = logon.Password;
            if (logon.IntegratedSecurity)
                builder["Integrated Security"] = true;

            using (DbConnection connection = factory.CreateConnection())
            {
                connection.ConnectionString = builder.ConnectionString;
                connection.Open();
                using (DbCommand command = connection.CreateCommand())
                {
                    // The reports' SQL is SQL Server's ([bracketed] names): MariaDB reads it in its MSSQL mode.
                    command.CommandText = "SET SESSION sql_mode = CONCAT(@@SESSION.sql_mode, ',MSSQL')";
                    command.ExecuteNonQuery();
                    command.CommandText = Select(report, table, command);
                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            var row = new object[reader.FieldCount];
                            for (int i = 0; i < row.Length; i++)
                                row[i] = reader.IsDBNull(i) ? null : reader.GetValue(i);
                            section.Rows.Add(row);
                        }
                    }
                }
            }
            return section;
        }

        /// <summary>
        /// SELECT of the layout's columns from the table, inner-joined to each command table on its links, WHERE the
        /// record selection formula holds.
        /// </summary>
        private static string Select(ReportDocument report, Table table, DbCommand command)
        {
            string alias = Quote(table.Name);
            string source = table.CommandSql == null ? Quote(table.Name) : "(" + table.CommandSql + ")";
            string sql = "SELECT " + string.Join(", ", report.Layout.Columns.Select(c => alias + "." + Quote(c.Field)))
                + " FROM " + source + " AS " + alias;

            var aliases = new List<string> { table.Name };
            if (report.Client != null)
            {
                foreach (CommandTable commandTable in report.Client.CommandTables)
                {
                    List<TableLink> links = report.Client.Links
                        .Where(l => string.Equals(l.TargetTableAlias, commandTable.Alias, StringComparison.OrdinalIgnoreCase)).ToList();
                    if (links.Count == 0)
                        throw new InvalidOperationException("The command table " + commandTable.Alias + " is linked to no table.");
                    var on = new List<string>();
                    foreach (TableLink link in links)
                    {
                        for (int i = 0; i < link.SourceFieldNames.Count; i++)
                            on.Add(Quote(link.SourceTableAlias) + "." + Quote(link.SourceFieldNames[i]) + " = "
                                + Quote(link.TargetTableAlias) + "." + Quote(link.TargetFieldNames[i]));
                    }
                    sql += " INNER JOIN (" + commandTable.CommandText + ") AS " + Quote(commandTable.Alias) + " ON " + string.Join(" AND ", on);
                    aliases.Add(commandTable.Alias);
                }
            }

            string where = SelectionFormula.ToSql(report.RecordSelectionFormula, aliases, report.ParameterFields, command);
            return where.Length == 0 ? sql : sql + " WHERE " + where;
        }

        /// <summary>A value as a report shows it.</summary>
        internal static string Text(object value)
        {
            // Values are shown in fixed invariant formats, such as dates as yyyy-MM-dd. The real
            // engine formats each field by the report's own format settings and the locale.
            switch (value)
            {
                case null:
                    return "";
                case DateTime date:
                    return date.TimeOfDay == TimeSpan.Zero ? date.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                case byte[] _:
                    return "(binary)";
                case IFormattable formattable:
                    return formattable.ToString(null, CultureInfo.InvariantCulture);
                default:
                    return value.ToString();
            }
        }
    }
}
