/*
 * Shows one response-code record for editing, or a blank form for adding one, and saves it through
 * TBLLISTRESPONSECODEModule. The session entry under c_strMsgStatusRPC_id chooses the mode. When
 * it is set, Page_Load loads that ID on the first request and btnDongY_Click validates and updates
 * the record. When it is absent, the form starts empty and btnDongY_Click validates the input,
 * rejects an existing code and inserts a new record. After a successful save, and on cancel, the
 * entry is removed and the browser is sent back to frmMsgStatusRPC.aspx. Flags are stored as the
 * strings "T" and "F".
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Data;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmDetailMsgStatusRPC : System.Web.UI.Page
    {
        #region Constant(s)

        /// <summary>
        /// Session key whose value is the ID of the record to edit; its presence alone puts both
        /// Page_Load and btnDongY_Click into edit mode.
        /// </summary>
        private const string c_strMsgStatusRPC_id = "frmMsgStatusRPC_id";

        #endregion

        #region Method(s)

        /// <summary>
        /// Copies the record found by i_strID into the controls and locks the code box, matching
        /// subUpdate, which never changes an existing record's ID.
        /// </summary>
        private void subLoadData(string i_strID)
        {
            TBLLISTRESPONSECODE l_objTBLLISTRESPONSECODE = new TBLLISTRESPONSECODE();
            TBLLISTRESPONSECODEModule l_objTBLLISTRESPONSECODEModule = new TBLLISTRESPONSECODEModule();
            l_objTBLLISTRESPONSECODE = l_objTBLLISTRESPONSECODEModule.GetById(i_strID);

            txtResponseCode.Text = l_objTBLLISTRESPONSECODE.ID;
            txtResponseCode.Enabled = false;
            txtDescriptionEnglish.Text = l_objTBLLISTRESPONSECODE.DESCRIPTION_E;
            txtDescriptionVietNam.Text = l_objTBLLISTRESPONSECODE.DESCRIPTION_V;
            // Only the exact string "T" ticks a box; "F", any other value or null leaves it
            // unticked.
            chkAuto_IQ.Checked = l_objTBLLISTRESPONSECODE.AUTO_IQ == "T" ? true : false;
            chkResend.Checked = l_objTBLLISTRESPONSECODE.RESEND == "T" ? true : false;


            // The flags are hidden in edit mode, yet subUpdate still reads their Checked state and
            // writes it back as "T" or "F".
            chkAuto_IQ.Visible = false;
            chkResend.Visible = false;
        }

        private void subClearControl()
        {
            txtDescriptionEnglish.Text = "";
            txtDescriptionVietNam.Text = "";
            txtResponseCode.Text = "";
            chkAuto_IQ.Checked = false;
            chkResend.Checked = false;
        }

        /// <summary>
        /// Updates the record for i_strID inside a transaction: it reloads it with GetById(i_strID,
        /// true), overwrites only the two descriptions and two flags, and leaves the stored ID as
        /// it was. The descriptions are saved as typed, untrimmed, although btnDongY_Click
        /// validated only the trimmed text.
        /// </summary>
        private void subUpdate(string i_strID)
        {
            TBLLISTRESPONSECODEModule l_objTBLLISTRESPONSECODE = new TBLLISTRESPONSECODEModule();
            TBLLISTRESPONSECODE l_objTmp = new TBLLISTRESPONSECODE();
            l_objTBLLISTRESPONSECODE.BeginTransaction();
            l_objTmp = l_objTBLLISTRESPONSECODE.GetById(i_strID, true);

            l_objTmp.DESCRIPTION_E = txtDescriptionEnglish.Text;
            l_objTmp.DESCRIPTION_V = txtDescriptionVietNam.Text;
            // Example: Resend ticked and Auto IQ unticked store RESEND = "T" and AUTO_IQ = "F".
            l_objTmp.RESEND = chkResend.Checked ? "T" : "F";
            l_objTmp.AUTO_IQ = chkAuto_IQ.Checked ? "T" : "F";

            l_objTBLLISTRESPONSECODE.SaveOrUpdate(l_objTmp);
            l_objTBLLISTRESPONSECODE.Commit();
        }

        /// <summary>
        /// Inserts a new record from the form with every text trimmed, so " 05 " is stored as ID
        /// "05". This matches the trimmed code that btnDongY_Click checked for duplicates.
        /// </summary>
        private void subAddNew()
        {
            TBLLISTRESPONSECODEModule l_objTBLLISTRESPONSECODE = new TBLLISTRESPONSECODEModule();
            TBLLISTRESPONSECODE l_objTBLLISTRESPONSECODEModule = new TBLLISTRESPONSECODE();
            l_objTBLLISTRESPONSECODE.BeginTransaction();
            try
            {
                l_objTBLLISTRESPONSECODEModule.ID = txtResponseCode.Text.Trim();
                l_objTBLLISTRESPONSECODEModule.RESEND = chkResend.Checked ? "T" :"F";
                l_objTBLLISTRESPONSECODEModule.AUTO_IQ = chkAuto_IQ.Checked ? "T" : "F";
                l_objTBLLISTRESPONSECODEModule.DESCRIPTION_E = txtDescriptionEnglish.Text.Trim();
                l_objTBLLISTRESPONSECODEModule.DESCRIPTION_V = txtDescriptionVietNam.Text.Trim();
                l_objTBLLISTRESPONSECODE.Save(l_objTBLLISTRESPONSECODEModule);
                l_objTBLLISTRESPONSECODE.Commit();

            }
            catch (Exception ex)
            {
                // A failure in building, saving or committing rolls the transaction back. The
                // caller then gets a plain Exception carrying only the original message, without
                // its type or stack.
                l_objTBLLISTRESPONSECODE.Rollback();
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region Event Handler(s)

        /// <summary>
        /// Loads the record only on the first request; on postbacks the controls keep the values
        /// the user posted, which the save handler then reads.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!this.Page.IsPostBack)
            {
                if (Session[c_strMsgStatusRPC_id] != null)
                {
                    subLoadData((string)Session[c_strMsgStatusRPC_id]);
                    if (txtResponseCode.Enabled == true)
                        txtDescriptionEnglish.Focus();
                    else txtResponseCode.Focus();

                }
            }        
        }
        
        /// <summary>
        /// Validates and saves in the mode set by the session entry. Checks run in a fixed order,
        /// and the first failure shows its coded warning and returns, so nothing is saved and the
        /// session entry stays for the next try.
        /// </summary>
        protected void btnDongY_Click(object sender, EventArgs e)
        {
            if (Session[c_strMsgStatusRPC_id] != null)
            {
                //Sua
                if ((txtDescriptionVietNam.Text.Trim() == ""))
                {
                    MessageBox1.Show("RPC001: " + clsCommon.fcnGetMessage("RPC001"), MessageBoxType.Warning);
                    return;
                }
                else if ((txtDescriptionEnglish.Text.Trim() == ""))
                {
                    MessageBox1.Show("RPC002: " + clsCommon.fcnGetMessage("RPC002"), MessageBoxType.Warning);
                    return;
                }

                // Length is checked on the trimmed text against the text box's MaxLength, and the
                // label's text names the field in the warning.
                if (this.txtDescriptionVietNam.Text.Trim() != "" && !clsCommon.fcnCheckLength(txtDescriptionVietNam.Text.Trim(), txtDescriptionVietNam.MaxLength))
                {
                    this.MessageBox1.Show(this.Label3.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
                    return;
                }
                if (this.txtDescriptionEnglish.Text.Trim() != "" && !clsCommon.fcnCheckLength(txtDescriptionEnglish.Text.Trim(), txtDescriptionEnglish.MaxLength))
                {
                    this.MessageBox1.Show(this.Label2.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
                    return;
                }
                subUpdate((string)Session[c_strMsgStatusRPC_id]);

            }
            else
            {
                // Add mode also needs a code; null or whitespace-only input shows DMSRPC1 before
                // any other check.
                if (txtResponseCode.Text == null || txtResponseCode.Text.Trim().Length==0)
                {
                    MessageBox1.Show("DMSRPC1: " + clsCommon.fcnGetMessage("DMSRPC1"), MessageBoxType.Warning);
                    return;
                }

                if ((this.txtDescriptionVietNam.Text.Trim() == ""))
                {
                    MessageBox1.Show("RPC001: " + clsCommon.fcnGetMessage("RPC001"), MessageBoxType.Warning);
                    return;
                }
                else if ((this.txtDescriptionEnglish.Text.Trim() == ""))
                {

                    MessageBox1.Show("RPC002: " + clsCommon.fcnGetMessage("RPC002"), MessageBoxType.Warning);
                    return;
                }

                if (this.txtResponseCode.Text.Trim() != "" && !clsCommon.fcnCheckLength(txtResponseCode.Text.Trim(), txtResponseCode.MaxLength))
                {
                    this.MessageBox1.Show(this.lblMaThongBao.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
                    return;
                }
                if (this.txtDescriptionVietNam.Text.Trim() != "" && !clsCommon.fcnCheckLength(txtDescriptionVietNam.Text.Trim(), txtDescriptionVietNam.MaxLength))
                {
                    this.MessageBox1.Show(this.Label3.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
                    return;
                }
                if (this.txtDescriptionEnglish.Text.Trim() != "" && !clsCommon.fcnCheckLength(txtDescriptionEnglish.Text.Trim(), txtDescriptionEnglish.MaxLength))
                {
                    this.MessageBox1.Show(this.Label2.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
                    return;
                }


                // Looks the trimmed code up before inserting; a non-null result means the code
                // already exists, so DMSRPC3 is shown and subAddNew is not called.
                TBLLISTRESPONSECODEModule l_objTBLLISTRESPONSECODE = new TBLLISTRESPONSECODEModule();
                TBLLISTRESPONSECODE l_objTBLLISTRESPONSECODEModule = new TBLLISTRESPONSECODE();
                l_objTBLLISTRESPONSECODEModule = l_objTBLLISTRESPONSECODE.GetById(txtResponseCode.Text.Trim());
                if(l_objTBLLISTRESPONSECODEModule != null)
                    {
                    MessageBox1.Show("DMSRPC3: " + clsCommon.fcnGetMessage("DMSRPC3"), MessageBoxType.Warning);
                    return;
                }

                subAddNew();
            }
            // Reached only after subUpdate or subAddNew returned without throwing; clearing the
            // entry makes the next visit to this page start in add mode.
            Session.Remove(c_strMsgStatusRPC_id);
            Response.Redirect("frmMsgStatusRPC.aspx");
        }

        protected void btnBoQua_Click(object sender, EventArgs e)
        {
            Session.Remove(c_strMsgStatusRPC_id);
            Response.Redirect("~/Modules/TinhTrangDichVuVaThongBaoLoi/frmMsgStatusRPC.aspx");
        }

        #endregion

        #region Overridden Method(s)

        /// <summary>
        /// Runs before the controls are built, so the language in Session["gstrLanguage"] sets the
        /// culture and UI culture for the whole request. Without that entry the default culture
        /// stays. An unknown culture name makes CultureInfo throw, and the error is rethrown as a
        /// plain Exception with just its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string l_strReferLang = Session["gstrLanguage"].ToString();
                    System.Globalization.CultureInfo uiCfg = new System.Globalization.CultureInfo(l_strReferLang);
                    System.Threading.Thread.CurrentThread.CurrentCulture = uiCfg;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = uiCfg;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion
    }
}
