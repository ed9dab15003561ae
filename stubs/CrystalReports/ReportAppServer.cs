// CrystalDecisions.ReportAppServer.* of the Crystal Reports stand-in (see ReportDocument.cs): the client document
// through which command tables and their links are added to a report, and the SQL it reads its rows with.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.DataDefModel;
using Engine = CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.ReportAppServer.ClientDoc
{
    public interface ISCDReportClientDocument
    {
        DatabaseController DatabaseController { get; }
        RowsetController RowsetController { get; }
        Database Database { get; }
    }

    internal sealed class ReportClientDocument : ISCDReportClientDocument
    {
        internal ReportClientDocument(Engine.ReportDocument report)
        {
            Report = report;
            Database = new Database();
            foreach (Engine.Table table in report.Database.Tables)
            {
                var mirror = new Table { Name = table.Name, Alias = table.Name, ConnectionInfo = new ConnectionInfo(table) };
                foreach (LayoutColumn column in report.Layout.Columns)
                    mirror.DataFields.Add(column.Field);
                Database.Tables.Add(mirror);
            }
            DatabaseController = new DatabaseController(this);
            RowsetController = new RowsetController(this);
        }

        internal Engine.ReportDocument Report { get; }
        internal List<CommandTable> CommandTables { get; } = new List<CommandTable>();
        internal List<TableLink> Links { get; } = new List<TableLink>();

        public DatabaseController DatabaseController { get; }
        public RowsetController RowsetController { get; }
        public Database Database { get; }
    }
}

namespace CrystalDecisions.ReportAppServer.Controllers
{
    using CrystalDecisions.ReportAppServer.ClientDoc;

    public class DatabaseController
    {
        private readonly ReportClientDocument document;

        internal DatabaseController(ReportClientDocument document)
        {
            this.document = document;
        }

        public void LogonEx(string serverName, string databaseName, string userName, string password)
        {
            document.Report.SetDatabaseLogon(userName, password, serverName, databaseName);
        }

        /// <summary>Adds a command table; it joins the report's rows through the links added for it.</summary>
        public void AddTable(Table table, object relatedTableLinks)
        {
            // relatedTableLinks is ignored here, and any table other than a command table is
            // refused. Crystal Reports' AddTable accepts other kinds of tables and adds the given
            // links together with the table.
            if (!(table is CommandTable command))
                throw new NotSupportedException("Only command tables can be added to a report of the stand-in.");
            if (string.IsNullOrWhiteSpace(command.CommandText))
                throw new ArgumentException("The command table " + command.Alias + " has no command text.", nameof(table));
            if (document.Database.Tables.Any(t => string.Equals(t.Alias, command.Alias, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("The report already has a table aliased " + command.Alias + ".", nameof(table));
            document.Database.Tables.Add(command);
            document.CommandTables.Add(command);
        }

        public void AddTableLink(TableLink tableLink)
        {
            foreach (string alias in new[] { tableLink.SourceTableAlias, tableLink.TargetTableAlias })
            {
                if (!document.Database.Tables.Any(t => string.Equals(t.Alias, alias, StringComparison.OrdinalIgnoreCase)))
                    throw new ArgumentException("The link names table " + alias + ", which the report does not have.", nameof(tableLink));
            }
            if (tableLink.SourceFieldNames.Count == 0 || tableLink.SourceFieldNames.Count != tableLink.TargetFieldNames.Count)
                throw new ArgumentException("A link needs as many target fields as source fields, at least one.", nameof(tableLink));
            document.Links.Add(tableLink);
        }
    }

    public class RowsetController
    {
        private readonly ReportClientDocument document;

        internal RowsetController(ReportClientDocument document)
        {
            this.document = document;
        }

        /// <summary>The SQL that the report's table reads its rows with.</summary>
        public void GetSQLStatement(GroupPath groupPath, out string sqlStatement)
        {
            // groupPath is ignored here, and the result is the SQL of the report's first table
            // alone. Crystal Reports builds the statement of the whole report for the given group
            // path.
            sqlStatement = ReportQuery.TableSql(document.Report.Database.Tables[0]);
        }
    }
}

namespace CrystalDecisions.ReportAppServer.DataDefModel
{
    /// <summary>The whole report (the stand-in has no groups).</summary>
    public class GroupPath
    {
    }

    public class Database
    {
        public Tables Tables { get; } = new Tables();
    }

    /// <summary>The report's tables; an enumeration sees those there when it began, so tables can be added meanwhile.</summary>
    public class Tables : IEnumerable<Table>
    {
        private readonly List<Table> items = new List<Table>();

        internal void Add(Table table) => items.Add(table);

        public IEnumerator<Table> GetEnumerator() => items.ToList().GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Table
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        public ConnectionInfo ConnectionInfo { get; set; }
        public Fields DataFields { get; set; } = new Fields();
    }

    public class CommandTable : Table
    {
        public string CommandText { get; set; }
    }

    /// <summary>Field names of a table.</summary>
    public class Fields : Collection<string>
    {
    }

    public class ConnectionInfo
    {
        private readonly Engine.Table table;
        private readonly Shared.ConnectionInfo logon;

        /// <summary>The live logon of a table of the report.</summary>
        internal ConnectionInfo(Engine.Table table)
        {
            this.table = table;
        }

        private ConnectionInfo(Shared.ConnectionInfo logon)
        {
            this.logon = logon;
        }

        private Shared.ConnectionInfo Logon => table != null ? table.LogOnInfo.ConnectionInfo : logon;

        public ConnectionInfo Clone(bool deepClone)
        {
            return new ConnectionInfo(deepClone ? Logon.Copy() : Logon);
        }
    }

    public enum CrTableJoinTypeEnum
    {
        crTableJoinTypeInner = 1,
    }

    public class TableLink
    {
        public string SourceTableAlias { get; set; }
        public string TargetTableAlias { get; set; }
        public CrTableJoinTypeEnum JoinType { get; set; } = CrTableJoinTypeEnum.crTableJoinTypeInner;
        public List<string> SourceFieldNames { get; set; } = new List<string>();
        public List<string> TargetFieldNames { get; set; } = new List<string>();
    }
}
