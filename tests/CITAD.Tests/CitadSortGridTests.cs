/*
 * Checks how CitadSortGrid.OrderString turns the sort held in a StateBag (expression, direction
 * and a number flag) into an ORDER BY fragment for the chosen database.
 */
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Data;
using Xunit;

namespace CITAD.Tests
{
    public class CitadSortGridTests
    {
        [Fact]
        public void OrderStringFollowsTheGridSortForEachDatabase()
        {
            StateBag state = new StateBag();
            state["_SortExpression"] = "AMOUNT";
            state["_SortDirection"] = SortDirection.Descending;
            // With _ConvertToNumber set, the column is sorted as a number: CONVERT(float,...) on
            // MSSQL and TO_NUMBER(...) on Oracle.
            state["_ConvertToNumber"] = true;
            Assert.Equal(" CONVERT(float,AMOUNT)  DESC", CitadSortGrid.OrderString(eDataBaseType.MSSQL, state));
            Assert.Equal(" TO_NUMBER(AMOUNT)  DESC", CitadSortGrid.OrderString(eDataBaseType.ORACLE, state));
            // A sort expression that is more than a column name, here one with a semicolon and a
            // second statement, yields no ordering at all.
            state["_SortExpression"] = "AMOUNT; DROP TABLE X";
            Assert.Equal("", CitadSortGrid.OrderString(eDataBaseType.ORACLE, state));
            // A grid that was never sorted gives no ordering either.
            Assert.Equal("", new CitadSortGrid { DBType = eDataBaseType.ORACLE, sortDirection = SortDirection.Descending }.OrderString(null));
        }
    }
}
