// CrystalDecisions.Shared of the Crystal Reports stand-in (see ReportDocument.cs): logon, parameters, export formats.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace CrystalDecisions.Shared
{
    public class TableLogOnInfo
    {
        public ConnectionInfo ConnectionInfo { get; internal set; } = new ConnectionInfo();
    }

    public class ConnectionInfo
    {
        public string ServerName { get; set; } = "";
        public string DatabaseName { get; set; } = "";
        public string UserID { get; set; } = "";
        public string Password { get; set; } = "";
        public bool IntegratedSecurity { get; set; }

        /// <summary>
        /// The driver's own logon properties. The stand-in reaches its data through MySql.Data and has none, so the
        /// collection stays empty.
        /// </summary>
        public DbConnectionAttributes Attributes { get; set; } = new DbConnectionAttributes();

        internal ConnectionInfo Copy() => (ConnectionInfo)MemberwiseClone();
    }

    public class DbConnectionAttributes
    {
        public NameValuePairs2 Collection { get; } = new NameValuePairs2();
    }

    public class NameValuePairs2 : Collection<NameValuePair2>
    {
    }

    public class NameValuePair2
    {
        public object Name { get; }
        public object Value { get; }
    }

    public enum ParameterValueKind
    {
        NumberParameter = 0,
        CurrencyParameter = 1,
        BooleanParameter = 2,
        DateParameter = 3,
        StringParameter = 4,
        DateTimeParameter = 5,
        TimeParameter = 6,
    }

    public abstract class ParameterValue
    {
    }

    public class ParameterDiscreteValue : ParameterValue
    {
        public object Value { get; set; }
    }

    public class ParameterValues : Collection<ParameterValue>
    {
    }

    public class ParameterField
    {
        internal ParameterField(string name, ParameterValueKind kind)
        {
            Name = name;
            ParameterValueType = kind;
        }

        internal string Name { get; }
        public ParameterValueKind ParameterValueType { get; }
        public ParameterValues CurrentValues { get; set; } = new ParameterValues();
    }

    public class ParameterFields
    {
        internal List<ParameterField> Items { get; } = new List<ParameterField>();

        /// <summary>The parameter of that name, ignoring case; a name the report lacks throws.</summary>
        public ParameterField this[string name]
        {
            get
            {
                ParameterField field = Items.FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
                if (field == null)
                    throw new ArgumentException("The report has no parameter named " + name + ".", nameof(name));
                return field;
            }
        }
    }

    /// <summary>The formats that the callers export to. Every Excel kind is written as .xlsx.</summary>
    public enum ExportFormatType
    {
        CrystalReport = 1,
        WordForWindows = 3,
        Excel = 4,
        PortableDocFormat = 5,
        ExcelRecord = 8,
        ExcelWorkbook = 12,
    }
}
