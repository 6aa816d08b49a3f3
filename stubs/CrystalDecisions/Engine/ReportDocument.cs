// Stands in for CrystalDecisions.CrystalReports.Engine.ReportDocument / ReportClass of the outside
// report renderer (not served by any registry). A plain renderer: it keeps the template path, the
// data, the parameter values and the subreports the code hands it, and shows them as HTML (the viewer
// page) or exports them (ExportToHttpResponse). The template's layout is not read: the title is the
// template's file name, then the parameters, then the rows of each bound table, then each subreport.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Web;
using CrystalDecisions.Shared;

[assembly: InternalsVisibleTo("CrystalDecisions.Web")]

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        private readonly Database database = new Database();
        private readonly DataDefinition dataDefinition;
        private readonly ReportDefinition reportDefinition = new ReportDefinition();
        private readonly Dictionary<string, ReportDocument> subreports = new Dictionary<string, ReportDocument>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> subreportOrder = new List<string>();
        private string subreportName;

        public ReportDocument()
        {
            dataDefinition = new DataDefinition(this);
        }

        /// <summary>The template the report stands for.</summary>
        public string FileName { get; set; }

        public void Load(string filename)
        {
            FileName = filename;
        }

        /// <summary>Lets go of the template; the document is not shown again after this.</summary>
        public void Close()
        {
            FileName = null;
        }

        public Database Database
        {
            get { return database; }
        }

        public DataDefinition DataDefinition
        {
            get { return dataDefinition; }
        }

        public ReportDefinition ReportDefinition
        {
            get { return reportDefinition; }
        }

        /// <summary>The subreport of that name; the same document on every call.</summary>
        public ReportDocument OpenSubreport(string subreportName)
        {
            ReportDocument sub;
            if (!subreports.TryGetValue(subreportName, out sub))
            {
                sub = new ReportDocument();
                sub.subreportName = subreportName;
                subreports.Add(subreportName, sub);
                subreportOrder.Add(subreportName);
            }
            return sub;
        }

        /// <summary>Sets the parameter at that position to the one value given.</summary>
        public void SetParameterValue(int index, object val)
        {
            ParameterValues values = new ParameterValues();
            values.Add(new ParameterDiscreteValue { Value = val });
            DataDefinition.ParameterFields[index].ApplyCurrentValues(values);
        }

        /// <summary>
        /// Writes the report to the response as an HTML page (whatever format is asked for: the
        /// stand-in has one rendering) and ends the response.
        /// </summary>
        public void ExportToHttpResponse(ExportFormatType formatType, HttpResponse response, bool asAttachment, string attachmentName)
        {
            response.Clear();
            response.ContentType = "text/html";
            response.ContentEncoding = Encoding.UTF8;
            if (asAttachment)
                response.AddHeader("Content-Disposition", "attachment; filename=" + attachmentName + ".htm");
            response.Write("<!DOCTYPE html><html><head><meta charset=\"utf-8\"/><title>" + HttpUtility.HtmlEncode(Title) + "</title></head><body>");
            WriteHtml(response.Output);
            response.Write("</body></html>");
            response.End();
        }

        /// <summary>The subreport name, else the template's file name without folder and extension.</summary>
        internal string Title
        {
            get
            {
                if (subreportName != null) return subreportName;
                string file = FileName;
                if (string.IsNullOrEmpty(file) && this is ReportClass) file = ((ReportClass)this).ResourceName;
                if (string.IsNullOrEmpty(file)) return "";
                file = file.Substring(file.LastIndexOfAny(new[] { '/', '\\' }) + 1);
                int dot = file.LastIndexOf('.');
                return dot > 0 ? file.Substring(0, dot) : file;
            }
        }

        /// <summary>The HTML rendering: title, parameters, rows, subreports.</summary>
        internal void WriteHtml(TextWriter w)
        {
            w.Write(subreportName == null ? "<div class=\"report\">" : "<div class=\"subreport\">");
            w.Write("<h2>" + HttpUtility.HtmlEncode(Title) + "</h2>");
            dataDefinition.ParameterFields.WriteHtml(w);
            database.Tables.WriteHtml(w);
            foreach (string name in subreportOrder)
                subreports[name].WriteHtml(w);
            w.Write("</div>");
        }
    }

    /// <summary>Base of the typed report classes generated for embedded templates.</summary>
    public class ReportClass : ReportDocument
    {
        public virtual string ResourceName { get; set; }
    }
}
