// The report layout of the Crystal Reports stand-in (see ReportDocument.cs): what an ".rpt" file holds here, as JSON.
//   {
//     "title": "Orders",                              shown above the rows; the file name when missing
//     "table": "orders",                              the database table the rows come from
//     "columns": [ { "field": "id", "heading": "No." }, { "field": "customer" } ],    no heading: the field; "": none
//     "parameters": [ { "name": "Region", "kind": "String" } ],    kinds: Boolean, Currency, Date, DateTime,
//                                                                   Number, String, Time
//     "recordSelectionFormula": "{orders.region} = {?Region}",
//     "subreports": [ { another layout, rendered after the report } ]
//   }
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CrystalDecisions.Shared;
using Newtonsoft.Json;

namespace CrystalDecisions
{
    internal sealed class ReportLayout
    {
        [JsonProperty("title")] public string Title;
        [JsonProperty("table")] public string Table;
        [JsonProperty("columns")] public List<LayoutColumn> Columns = new List<LayoutColumn>();
        [JsonProperty("parameters")] public List<LayoutParameter> Parameters = new List<LayoutParameter>();
        [JsonProperty("recordSelectionFormula")] public string RecordSelectionFormula;
        [JsonProperty("subreports")] public List<ReportLayout> Subreports = new List<ReportLayout>();

        private static readonly JsonSerializerSettings Settings = new JsonSerializerSettings
        {
            MissingMemberHandling = MissingMemberHandling.Error,
            NullValueHandling = NullValueHandling.Ignore,
            Formatting = Formatting.Indented,
        };

        internal static ReportLayout Read(string path)
        {
            ReportLayout layout;
            try
            {
                // The real Crystal Reports engine loads .rpt files in its own binary format, which
                // this stub cannot open. Here only the JSON layout is read, and any JSON error,
                // including a member this class lacks (MissingMemberHandling.Error), comes out as
                // InvalidDataException.
                layout = JsonConvert.DeserializeObject<ReportLayout>(File.ReadAllText(path), Settings);
            }
            catch (JsonException ex)
            {
                throw new InvalidDataException("The report " + path + " is no report layout: " + ex.Message, ex);
            }
            if (layout == null)
                throw new InvalidDataException("The report " + path + " is empty.");
            layout.Check(Path.GetFileNameWithoutExtension(path));
            return layout;
        }

        private void Check(string name)
        {
            if (string.IsNullOrWhiteSpace(Title))
                Title = name;
            if (string.IsNullOrWhiteSpace(Table))
                throw new InvalidDataException("The report " + name + " names no table.");
            if (Columns.Count == 0 || Columns.Any(c => string.IsNullOrWhiteSpace(c.Field)))
                throw new InvalidDataException("The report " + name + " needs columns, each naming a field.");
            foreach (LayoutParameter parameter in Parameters)
                parameter.ValueKind();
            foreach (ReportLayout sub in Subreports)
                sub.Check(name + " subreport");
        }

        internal string Serialize() => JsonConvert.SerializeObject(this, Settings);

        internal ReportLayout WithFormula(string formula)
        {
            var copy = (ReportLayout)MemberwiseClone();
            copy.RecordSelectionFormula = formula;
            return copy;
        }
    }

    internal sealed class LayoutColumn
    {
        [JsonProperty("field")] public string Field;
        [JsonProperty("heading")] public string Heading;
    }

    internal sealed class LayoutParameter
    {
        [JsonProperty("name")] public string Name;
        [JsonProperty("kind")] public string Kind;

        internal ParameterValueKind ValueKind()
        {
            if (!string.IsNullOrWhiteSpace(Kind) && Enum.TryParse(Kind + "Parameter", true, out ParameterValueKind kind))
                return kind;
            throw new InvalidDataException("The parameter " + Name + " has no known kind: " + Kind + ".");
        }
    }
}
