/*
 * Edits one service record whose key the list page leaves in Session["frmService_id"]. On first
 * load the category dropdown is filled and the record's values are shown, with code and category
 * locked. Confirming saves the two names and the selected category inside a transaction and
 * returns to the list. Cancelling removes the session key first, then returns to the list.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Collections.Generic;
using System.Xml.Linq;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmDetailService : System.Web.UI.Page
    {
        private const string c_frmService_id = "frmService_id";

        /// <summary>
        /// Fills the category dropdown from all category records, using ID as the value. The text
        /// is the English name unless the session language is vi-VN; a missing language also falls
        /// back to English. With no records the list stays empty and no item is selected.
        /// </summary>
        private void subLoadCboTypeOfService()
        {
            cboTypeService.Items.Clear();
            
            IList<TBLCATEGORISE_LIST> lst = (new TBLCATEGORISE_LISTModule()).GetAll();
            if (lst.Count > 0)
            {

                cboTypeService.DataValueField = "ID";
                switch ((string)Session["gstrLanguage"])
                {
                    case ("en-US"):
                        {
                            cboTypeService.DataTextField = "NAME_E";
                            break;
                        }
                    case ("vi-VN"):
                        {
                            cboTypeService.DataTextField = "NAME_V";
                            break;
                        }
                    default:
                        {
                            cboTypeService.DataTextField = "NAME_E";
                            break;
                        }
                }

                cboTypeService.DataSource = lst;
                cboTypeService.DataBind();
            }

            if (cboTypeService.Items.Count > 0)
            {
                cboTypeService.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Shows the record for the given key. Setting the dropdown's Text selects the item whose
        /// value equals CAT_ID, so the dropdown must already be filled; Page_Load calls
        /// subLoadCboTypeOfService first for that reason.
        /// </summary>
        private void subLoadData(string i_strTRX_TYPE)
        {
            TBLSERVICE_LIST tblS = new TBLSERVICE_LIST();
            tblS = (new TBLSERVICE_LISTModule()).GetById(i_strTRX_TYPE);

            cboTypeService.Text = tblS.CAT_ID;
            txtSERVCODE.Text = tblS.ID;
            txtNameE.Text = tblS.NAME_E;
            txtNameV.Text = tblS.NAME_V;
            txtSERVCODE.Enabled = false;
            cboTypeService.Enabled = false;
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                this.subLoadCboTypeOfService();
                if (Session[c_frmService_id] != null)
                {
                    this.subLoadData((string)Session[c_frmService_id]);
                }
            }
        }

        /// <summary>
        /// Without a session key nothing is saved, but the page still returns to the list. The
        /// record is reloaded inside the transaction and only the names and category change. Any
        /// failure rolls back and rethrows the original exception. The session key is left in place
        /// after saving.
        /// </summary>
        protected void btnDongY_Click(object sender, EventArgs e)
        {
            if (Session[c_frmService_id] != null)
            {
                TBLSERVICE_LIST tlM = new TBLSERVICE_LIST();
                TBLSERVICE_LISTModule tlMdl = new TBLSERVICE_LISTModule();
                tlMdl.BeginTransaction();
                try
                {
                    tlM = tlMdl.GetById((string)Session[c_frmService_id],true);
                    tlM.NAME_E = txtNameE.Text;
                    tlM.NAME_V = txtNameV.Text;
                    tlM.CAT_ID = cboTypeService.SelectedValue;
                    tlMdl.SaveOrUpdate(tlM);
                    tlMdl.Commit();
                }
                catch (Exception ex)
                {
                    tlMdl.Rollback();
                    throw;
                }
            }
            Response.Redirect("frmService.aspx");
        }

        protected void btnBoQua_Click(object sender, EventArgs e)
        {
            Session.Remove(c_frmService_id);
            Response.Redirect("frmService.aspx");
        }

        /// <summary>
        /// Applies the session language to the thread culture before controls load. Any failure is
        /// rethrown as a new Exception carrying only the original message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string m_strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo cul = new System.Globalization.CultureInfo(m_strLanguage);

                    System.Threading.Thread.CurrentThread.CurrentCulture = cul;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = cul;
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
