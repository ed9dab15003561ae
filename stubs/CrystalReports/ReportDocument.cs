// Stand-in for the SAP Crystal Reports .NET runtime (CrystalDecisions.CrystalReports.Engine, .Shared and
// .ReportAppServer.*), which no package registry serves. It holds only the types and members that 007's
// CrystalUtis.vb and 010's Reports.aspx.vb call, and does their work itself:
// - a report layout (the ".rpt" file) is a plain JSON file of this stand-in's own (ReportLayout.cs): title, table,
//   columns, and optionally parameters with their kinds, a record-selection formula and subreports;
// - the rows come from the report's data source, reached with the logon the report was given, through the
//   provider MySql.Data.MySqlClient that DbProviderFactories finds: the table (or the SQL set by SetSQLCommandTable),
//   inner-joined to the command tables added through the client document, filtered by the record-selection
//   formula translated into SQL (ReportQuery.cs, SelectionFormula.cs); the reports' SQL is SQL Server's, which MariaDB
//   reads in its MSSQL mode;
// - the rows are rendered as PDF (PdfPig), Word and Excel (Open XML), or written back as a layout (ReportRenderer.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using CrystalDecisions.ReportAppServer.ClientDoc;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : IDisposable
    {
        private ReportLayout layout;
        private ReportClientDocument clientDocument;
        private bool disposed;

        public ReportDocument()
        {
            Database = new Database();
            Subreports = new Subreports();
            ParameterFields = new ParameterFields();
            RecordSelectionFormula = "";
        }

        public Database Database { get; private set; }
        public Subreports Subreports { get; private set; }
        public ParameterFields ParameterFields { get; private set; }
        public string RecordSelectionFormula { get; set; }

        /// <summary>The client document, kept per report: the command tables and links added to it join the report's rows.</summary>
        public ISCDReportClientDocument ReportClientDocument
        {
            get
            {
                Loaded();
                return clientDocument ??= new ReportClientDocument(this);
            }
        }

        internal ReportLayout Layout => layout;
        internal ReportClientDocument Client => clientDocument;

        public void Load(string filename)
        {
            Open(ReportLayout.Read(filename));
        }

        private void Open(ReportLayout read)
        {
            layout = read;
            clientDocument = null;
            Database = new Database();
            Database.Tables.Add(new Table(read.Table));
            ParameterFields = new ParameterFields();
            foreach (LayoutParameter parameter in read.Parameters)
                ParameterFields.Items.Add(new ParameterField(parameter.Name, parameter.ValueKind()));
            RecordSelectionFormula = read.RecordSelectionFormula ?? "";
            Subreports = new Subreports();
            foreach (ReportLayout sub in read.Subreports)
            {
                var subreport = new ReportDocument();
                subreport.Open(sub);
                Subreports.Add(subreport);
            }
        }

        public void SetDatabaseLogon(string user, string password, string server, string database)
        {
            foreach (Table table in Database.Tables)
            {
                ConnectionInfo info = table.LogOnInfo.ConnectionInfo;
                info.UserID = user;
                info.Password = password;
                info.ServerName = server;
                info.DatabaseName = database;
            }
        }

        /// <summary>Makes the rows of the table named tableName those of sqlCommand, read with connectionInfo.</summary>
        public void SetSQLCommandTable(ConnectionInfo connectionInfo, string tableName, string sqlCommand)
        {
            Loaded();
            Table table = Database.Tables.FirstOrDefault(t => string.Equals(t.Name, tableName, StringComparison.OrdinalIgnoreCase));
            if (table == null)
                throw new ArgumentException("The report has no table named " + tableName + ".", nameof(tableName));
            if (string.IsNullOrWhiteSpace(sqlCommand))
                throw new ArgumentException("The SQL command of table " + tableName + " is empty.", nameof(sqlCommand));
            table.CommandSql = sqlCommand;
            if (connectionInfo != null)
                table.LogOnInfo.ConnectionInfo = connectionInfo.Copy();
        }

        public Stream ExportToStream(ExportFormatType formatType)
        {
            return new MemoryStream(Export(formatType), false);
        }

        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            File.WriteAllBytes(fileName, Export(formatType));
        }

        /// <summary>Sends the export as the whole response and completes the request (no Response.End: its thread abort breaks Mono's FastCGI host).</summary>
        public void ExportToHttpResponse(ExportFormatType formatType, HttpResponse response, bool asAttachment, string attachmentName)
        {
            byte[] bytes = Export(formatType);
            response.ClearContent();
            response.ClearHeaders();
            response.ContentType = ReportRenderer.ContentType(formatType);
            response.AddHeader("Content-Disposition", (asAttachment ? "attachment" : "inline") + "; filename=\"" + attachmentName + ReportRenderer.Extension(formatType) + "\"");
            response.BinaryWrite(bytes);
            response.Flush();
            // Nothing more goes out after the file: the page runs on, but writes nothing.
            response.SuppressContent = true;
            HttpContext.Current?.ApplicationInstance?.CompleteRequest();
        }

        private byte[] Export(ExportFormatType formatType)
        {
            Loaded();
            var sections = new List<ReportSection> { ReportQuery.Read(this) };
            foreach (ReportDocument subreport in Subreports)
                sections.Add(ReportQuery.Read(subreport));
            return ReportRenderer.Render(formatType, sections, layout.WithFormula(RecordSelectionFormula));
        }

        private void Loaded()
        {
            if (disposed)
                throw new ObjectDisposedException(nameof(ReportDocument));
            if (layout == null)
                throw new InvalidOperationException("No report is loaded.");
        }

        public void Dispose()
        {
            disposed = true;
            clientDocument = null;
            foreach (ReportDocument subreport in Subreports)
                subreport.Dispose();
        }
    }

    public class Database
    {
        public Tables Tables { get; } = new Tables();
    }

    public class Tables : IEnumerable<Table>
    {
        private readonly List<Table> items = new List<Table>();

        public Table this[int index] => items[index];

        internal void Add(Table table) => items.Add(table);

        public IEnumerator<Table> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Table
    {
        internal Table(string name)
        {
            Name = name;
            LogOnInfo = new TableLogOnInfo();
        }

        internal string Name { get; }

        /// <summary>The table's own logon: changes to it apply to the table.</summary>
        public TableLogOnInfo LogOnInfo { get; }

        /// <summary>SQL whose rows stand for the table (SetSQLCommandTable); Nothing reads the table itself.</summary>
        internal string CommandSql { get; set; }
    }

    public class Subreports : IEnumerable<ReportDocument>
    {
        private readonly List<ReportDocument> items = new List<ReportDocument>();

        internal void Add(ReportDocument subreport) => items.Add(subreport);

        public IEnumerator<ReportDocument> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
