/*
 * Fills lsbOperation with operation codes, reading TBLOPERATION2 when the query string bytOp is
 * "2" and TBLOPERATION1 otherwise, and appends " 1" or " 2" to the page title to match. Each item
 * has the ID as its value and the padded ID plus name as its text, rows alternate between two CSS
 * classes, and the first item is selected. With mode=init, nothing is loaded.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Web.Modules.DanhSachLoaiNghiepVu
{
    public partial class Operation : System.Web.UI.Page
    {
        /// <summary>
        /// Any exception during loading is caught and ignored, so the page renders with whatever
        /// items were added before the failure.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    //Kiểm tra mode nhận về để thực hiện các tác vụ tương ứng
                    if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                    {
                        // Returning here skips the client handlers and the list, so the list box
                        // renders empty.
                        return;

                    }
                    lsbOperation.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsbOperation.Attributes.Add("ondblclick", "fcnGetOprt()");

                    //Danh sách cho điện khác
                    if (Request.QueryString["bytOp"] == null)
                    {
                        subGetOperation(1);
                        Page.Title += " 1";
                    }
                    else if (Request.QueryString["bytOp"].ToString() == "2")
                    {
                        subGetOperation(2);
                        Page.Title += " 2";
                    }
                    else
                    {
                        subGetOperation(1);
                        Page.Title += " 1";
                    }

                    lsbOperation.Focus();

                }
            }
            catch (Exception)
            {
            }

        }

        #region

        /// <summary>
        /// A value of 1 reads TBLOPERATION1, and any other value reads TBLOPERATION2, both ordered
        /// by their code column.
        /// </summary>
        private void subGetOperation(int i_intOpType)
        {
            if (i_intOpType == 1)
            {
                TBLOPERATION1Module opr1md = new TBLOPERATION1Module();
                List<TBLOPERATION1> tblOrt1 = opr1md.GetByQueryString("FROM TBLOPERATION1 ORDER BY OPERT1");
                for (int i = 0; i < tblOrt1.Count; i++)
                {
                    ListItem item = new ListItem();
                    item.Value = tblOrt1[i].ID;
                    // The ID is padded to width 2 with the decoded &nbsp; string, which gives
                    // non-breaking spaces that keep the padding visible in HTML.
                    item.Text = global::CITAD.Common.clsCommon.fcnPadLeft(tblOrt1[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + tblOrt1[i].NAME;
                    // Index 0 and other even rows get grid-alternating, and odd rows get grid-row.
                    if (i % 2 == 1)
                        item.Attributes.Add("class", "grid-row");
                    else
                        item.Attributes.Add("class", "grid-alternating");

                    lsbOperation.Items.Add(item);

                }

            }
            else
            {
                TBLOPERATION2Module opr2md = new TBLOPERATION2Module();
                List<TBLOPERATION2> tblOrt2 = opr2md.GetByQueryString("FROM TBLOPERATION2 ORDER BY OPERT2");
                for (int i = 0; i < tblOrt2.Count; i++)
                {
                    ListItem item = new ListItem();
                    item.Value = tblOrt2[i].ID;
                    // Type 2 codes are padded to width 3 instead of 2.
                    item.Text = global::CITAD.Common.clsCommon.fcnPadLeft(tblOrt2[i].ID, 3, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + tblOrt2[i].NAME;
                    if (i % 2 == 1)
                        item.Attributes.Add("class", "grid-row");
                    else
                        item.Attributes.Add("class", "grid-alternating");

                    lsbOperation.Items.Add(item);

                }

            }
            // The first item is selected only when the list is not empty.
            if (lsbOperation.Items.Count > 0)
            {
                lsbOperation.Items[0].Selected = true;
            }
        }

        #endregion

        /// <summary>
        /// There is no default language: without a session value, the thread culture is left
        /// unchanged. Any failure is rethrown as a new Exception that carries only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);

            }

        }

    }
}
