/*
 * Tests CITADSession, a list kept by name in session state, by building an in-process session
 * container by hand and attaching it to a new HttpContext that stays current only while the test
 * runs.
 */
using System.IO;
using System.Web;
using System.Web.SessionState;
using CITAD.Common;
using Xunit;

namespace CITAD.Tests
{
    public class CITADSessionTests
    {
        [Fact]
        public void NextAndPreviousWrapAroundTheSessionList()
        {
            HttpContext context = new HttpContext(new HttpRequest("", "http://127.0.0.1/", ""), new HttpResponse(new StringWriter()));
            SessionStateUtility.AddHttpSessionStateToContext(context, new HttpSessionStateContainer("t", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            HttpContext.Current = context;
            try
            {
                CITADSession list = new CITADSession("TaoLenhChuyenTien");
                list.Add("A"); list.Add("B"); list.Add("C"); list.Add("A");
                // A second instance with the same name sees the same list, and the repeated "A" is
                // not counted again, so the count is 3.
                Assert.Equal(3, new CITADSession("TaoLenhChuyenTien").Count);
                Assert.Equal("B", list.NextItem("A"));
                // Navigation wraps round: after the last item "C" comes the first, "A", and before
                // "A" comes "C".
                Assert.Equal("A", list.NextItem("C"));
                Assert.Equal("C", list.PreviousItem("A"));
                // An item that is not in the list gives an empty string, not a neighbour.
                Assert.Equal("", list.PreviousItem("X"));
            }
            finally
            {
                HttpContext.Current = null;
            }
        }
    }
}
