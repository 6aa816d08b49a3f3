/*
 * Builds the ORDER BY fragment for a sorted grid: a column expression followed by ASC or DESC. The
 * constructor works out the direction from the grid's sort event and the state bag, and the
 * instance OrderString turns the stored properties into text. The static overload does the same
 * from the _SortExpression, _SortDirection and _ConvertToNumber view state entries. Both overloads
 * return an empty string when the expression is missing or fails the character check, and they can
 * wrap the column in a numeric conversion chosen by database type.
 */
#region System
using System;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;//chứa sortDirection

#endregion

#region Citad
using CITAD.Data;
#endregion

namespace CITAD.Common
{
    public class CitadSortGrid
    {
        #region properties
        private string _SortExpression;
        public string SortExpression
        {
            set { _SortExpression = value; }
            get { return _SortExpression; }
        }

        private SortDirection _sortDirection;
        public SortDirection sortDirection
        {
            set { _sortDirection = value; }
            get { return _sortDirection; }
        }
        private eDataBaseType _DBType;
        public eDataBaseType DBType
        {
            set { _DBType = value; }
            get { return _DBType; }
        }
        private StateBag _stateBag;
        public StateBag stateBag
        {
            set { _stateBag = value; }
            get { return _stateBag; }
        }
        private bool _ConvertToNumber;
        public bool ConvertToNumber
        {
            set { _ConvertToNumber = value; }
            get { return _ConvertToNumber; }
        }  
        #endregion

        #region Contructors
        public CitadSortGrid()
        {
        }
        public CitadSortGrid(GridViewSortEventArgs i_EventArgs, StateBag i_stateBag)
        {
            // A second click on the same column that the state bag records as ascending flips the
            // direction to descending, e.g. stored "NAME"/Ascending plus a click on NAME gives
            // Descending. Any other case keeps the event's direction. When the expressions match,
            // _SortDirection must be present, because unboxing a null entry throws. The state bag
            // is only read here.
            if ((i_EventArgs.SortExpression == (string)i_stateBag["_SortExpression"]) && ((SortDirection)i_stateBag["_SortDirection"] == SortDirection.Ascending))
            {
                i_EventArgs.SortDirection = SortDirection.Descending;
            }

            this.SortExpression = i_EventArgs.SortExpression;
            this.sortDirection = i_EventArgs.SortDirection;
        }
        #endregion

        #region Method
        public string OrderString(clsDAL objDAL)
        {
            // With a null objDAL, DBType keeps whatever value was set earlier, or the enum
            // default.
            if (objDAL != null)
                DBType = objDAL.DataBaseType;

            string order = SortExpression;
            if (string.IsNullOrEmpty(order))
                return "";
            // Any character outside word characters, dots, square brackets, commas and spaces
            // makes the method return no ordering at all.
            if (!IsSafeSortExpression(order))
                return "";

            // With "AMOUNT", ascending and MSSQL, the result is " CONVERT(float,AMOUNT)  ASC". Any
            // other database type gets TO_NUMBER instead.
            if (ConvertToNumber)
            {
                if (DBType == eDataBaseType.MSSQL)
                    order = " CONVERT(float," + order + ") ";
                else
                    order = " TO_NUMBER(" + order + ") ";
            }
            return order + " " + ConvertSortDirectionToString(this.sortDirection);

        }

        /// <summary>
        /// Generating a Order string 
        /// </summary>
        /// <param name="eDBType">database type</param>
        /// <param name="viewState">viewState</param>
        /// <returns>Order string</returns>
        public static string OrderString(eDataBaseType eDBType, StateBag viewState)
        {
            if (viewState["_SortExpression"] == null)
                return "";

            string order = viewState["_SortExpression"].ToString();
            if (order == "")
                return "";
            if (!IsSafeSortExpression(order))
                return "";

            SortDirection eSort = SortDirection.Ascending;
            bool hasNum = false;


            // A missing direction entry falls back to ascending, and a missing _ConvertToNumber
            // entry means no numeric wrapping.
            if (viewState["_SortDirection"] != null)
            {
                eSort = (SortDirection)viewState["_SortDirection"];
            }

            if (viewState["_ConvertToNumber"] != null)
            {
                hasNum = (bool)viewState["_ConvertToNumber"];
            }

            if (hasNum)
            {
                if (eDBType == eDataBaseType.MSSQL)
                    order = " CONVERT(float," + order + ") ";
                else
                    order = " TO_NUMBER(" + order + ") ";
            }

            return order + " " + ConvertSortDirectionToString(eSort);
        }

        /// <summary>
        /// Checking that a sort expression holds only column names
        /// </summary>
        /// <param name="expression">sort expression</param>
        /// <returns>true if it may be put into an order clause</returns>
        private static bool IsSafeSortExpression(string expression)
        {
            // Null and empty both pass here; the callers turn away a null or empty expression
            // before this check.
            return string.IsNullOrEmpty(expression) || Regex.IsMatch(expression, @"^[\w.\[\], ]+$");
        }

        /// <summary>
        /// Converting Sort direction to string which is applicable for SQL Server
        /// </summary>
        /// <param name="sortDirection">sort Direction</param>
        /// <returns>SQL sort direction</returns>
        private static string ConvertSortDirectionToString(SortDirection sortDirection)
        {
            string sortDir = String.Empty;

            // A value other than Ascending or Descending leaves the direction empty, so the
            // caller's result ends with just the column and a space.
            switch (sortDirection)
            {
                case SortDirection.Ascending:
                    sortDir = "ASC";
                    break;
                case SortDirection.Descending:
                    sortDir = "DESC";
                    break;
            }

            return sortDir;
        }
        #endregion
    }
}
