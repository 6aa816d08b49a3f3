// Stands in for CrystalDecisions.CrystalReports.Engine.Database / Tables / Table of the outside report
// renderer (not served by any registry): the report's data tables, each keeping the data the code
// binds to it (a DataTable, or a list of objects whose public properties are the fields) and showing
// it as an HTML table.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Web;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class Database
    {
        private readonly Tables tables = new Tables();

        public Tables Tables
        {
            get { return tables; }
        }
    }

    public class Tables
    {
        private readonly List<Table> list = new List<Table>();

        /// <summary>The table at that position. The template's tables are not read, so a table is made when first asked for.</summary>
        public Table this[int index]
        {
            get
            {
                while (list.Count <= index) list.Add(new Table());
                return list[index];
            }
        }

        internal void WriteHtml(TextWriter w)
        {
            foreach (Table table in list) table.WriteHtml(w);
        }
    }

    public class Table
    {
        private object source;

        public void SetDataSource(DataTable dataTable)
        {
            source = dataTable;
        }

        public void SetDataSource(IEnumerable enumerable)
        {
            source = enumerable;
        }

        internal void WriteHtml(TextWriter w)
        {
            List<string> columns = new List<string>();
            List<object[]> rows = new List<object[]>();
            DataTable dataTable = source as DataTable;
            if (dataTable != null)
            {
                foreach (DataColumn column in dataTable.Columns) columns.Add(column.ColumnName);
                foreach (DataRow row in dataTable.Rows)
                    if (row.RowState != DataRowState.Deleted) rows.Add(row.ItemArray);
            }
            else if (source is IEnumerable)
            {
                foreach (object item in (IEnumerable)source)
                {
                    if (item == null) continue;
                    PropertyDescriptorCollection props = TypeDescriptor.GetProperties(item);
                    if (columns.Count == 0)
                        foreach (PropertyDescriptor prop in props) columns.Add(prop.Name);
                    object[] values = new object[columns.Count];
                    for (int i = 0; i < columns.Count; i++)
                    {
                        PropertyDescriptor prop = props[columns[i]];
                        values[i] = prop == null ? null : prop.GetValue(item);
                    }
                    rows.Add(values);
                }
            }
            else
            {
                return;
            }
            w.Write("<table class=\"report-data\" border=\"1\"><tr>");
            foreach (string column in columns) w.Write("<th>" + HttpUtility.HtmlEncode(column) + "</th>");
            w.Write("</tr>");
            foreach (object[] row in rows)
            {
                w.Write("<tr>");
                foreach (object value in row) w.Write("<td>" + HttpUtility.HtmlEncode(Format(value)) + "</td>");
                w.Write("</tr>");
            }
            w.Write("</table>");
        }

        internal static string Format(object value)
        {
            return value == null || value is DBNull ? "" : Convert.ToString(value, CultureInfo.CurrentCulture);
        }
    }
}
