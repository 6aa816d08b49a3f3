// Stands in for CrystalDecisions.CrystalReports.Engine.DataDefinition / ParameterFieldDefinitions /
// ParameterFieldDefinition of the outside report renderer (not served by any registry): the report's
// parameter fields, found by name (or by name within a subreport, or by position) and keeping the
// current values applied to them, which the rendering shows.
using System;
using System.Collections.Generic;
using System.IO;
using System.Web;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class DataDefinition
    {
        private readonly ParameterFieldDefinitions parameterFields;

        internal DataDefinition(ReportDocument report)
        {
            parameterFields = new ParameterFieldDefinitions(report);
        }

        public ParameterFieldDefinitions ParameterFields
        {
            get { return parameterFields; }
        }
    }

    /// <summary>
    /// The template's parameter list is not read, so a field is made when first asked for, and the
    /// fields stand in the order they were first asked for.
    /// </summary>
    public class ParameterFieldDefinitions
    {
        private readonly ReportDocument report;
        private readonly List<ParameterFieldDefinition> list = new List<ParameterFieldDefinition>();

        internal ParameterFieldDefinitions(ReportDocument report)
        {
            this.report = report;
        }

        public ParameterFieldDefinition this[int index]
        {
            get
            {
                while (list.Count <= index) list.Add(new ParameterFieldDefinition(null));
                return list[index];
            }
        }

        public ParameterFieldDefinition this[string fieldName]
        {
            get
            {
                foreach (ParameterFieldDefinition field in list)
                    if (string.Equals(field.Name, fieldName, StringComparison.OrdinalIgnoreCase)) return field;
                ParameterFieldDefinition added = new ParameterFieldDefinition(fieldName);
                list.Add(added);
                return added;
            }
        }

        /// <summary>The field of that name in the named subreport.</summary>
        public ParameterFieldDefinition this[string fieldName, string subreportName]
        {
            get { return report.OpenSubreport(subreportName).DataDefinition.ParameterFields[fieldName]; }
        }

        internal void WriteHtml(TextWriter w)
        {
            if (list.Count == 0) return;
            w.Write("<table class=\"report-parameters\">");
            for (int i = 0; i < list.Count; i++)
            {
                string name = list[i].Name ?? "#" + (i + 1);
                w.Write("<tr><th>" + HttpUtility.HtmlEncode(name) + "</th><td>" + HttpUtility.HtmlEncode(string.Join(", ", list[i].Values)) + "</td></tr>");
            }
            w.Write("</table>");
        }
    }

    public class ParameterFieldDefinition : IParameterField
    {
        internal readonly string Name;
        internal readonly List<string> Values = new List<string>();

        internal ParameterFieldDefinition(string name)
        {
            Name = name;
        }

        /// <summary>Replaces the field's current values with those given.</summary>
        public void ApplyCurrentValues(ParameterValues currentValues)
        {
            Values.Clear();
            foreach (ParameterDiscreteValue value in currentValues) Values.Add(Table.Format(value.Value));
        }
    }
}
