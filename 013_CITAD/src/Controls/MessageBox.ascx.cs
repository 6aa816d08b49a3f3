/*
 * Shows a modal popup message on the hosting page. Each Show overload puts either plain text or a
 * list of strings, rendered as an HTML bulleted list, into the MBoxMessage label and then opens
 * ModalPopupExtender1. Overloads that take a MessageBoxType go through fcnSetBoxType, which picks
 * an icon and a title (Vietnamese or English, by session language) before opening the popup. The
 * other overloads leave the icon and title from earlier calls in place. Focus moves to the OK
 * button only when ScriptManager1 has been assigned, and nothing in this class assigns it.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Core;
using CITAD.Data;

namespace CITAD.Controls
{
    public partial class MessageBox : System.Web.UI.UserControl
    {
        #region Controls

        /// <summary>
        /// Stays null unless the host assigns it, and every Show path checks for null before
        /// setting focus.
        /// </summary>
        public ScriptManager ScriptManager1;

        /// <summary>
        /// Set to the MBoxMessage label on the first request only, so on a postback it holds
        /// whatever the host assigned, or null.
        /// </summary>
        public Label Messages;

        #endregion

        #region Properties

        /// <summary>
        /// The setter replaces only the field reference; the button already in the control tree is
        /// not swapped.
        /// </summary>
        public Button btnOK
        {
            get
            {
                return MBoxOK;
            }
            set
            {
                MBoxOK = value;
            }
        }

        /// <summary>
        /// Passes straight through to the extender's OnOkScript, the client script run when OK is
        /// pressed.
        /// </summary>
        public string OnOKScript
        {
            get
            {
                return ModalPopupExtender1.OnOkScript;
            }
            set
            {
                ModalPopupExtender1.OnOkScript = value;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Runs its assignments only on the first request; postbacks skip them.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                this.Messages = MBoxMessage;
                btnOK = this.MBoxOK;
            }
        }

        #endregion



        #region Methods

        /// <summary>
        /// Defaults to Info, so a plain message gets the info icon and title.
        /// </summary>
        public void Show(string i_strMessage)
        {
            this.Show(i_strMessage, MessageBoxType.Info);
        }

        /// <summary>
        /// Each element must be a string, or the foreach cast throws InvalidCastException. Items
        /// "A" and "B" give &lt;ul&gt;&lt;li&gt;A&lt;/li&gt;&lt;li&gt;B&lt;/li&gt;&lt;/ul&gt;, and
        /// an empty list gives &lt;ul&gt;&lt;/ul&gt;. Icon, title and color stay as left by earlier
        /// calls.
        /// </summary>
        public void Show(ArrayList i_listStr)
        {
            string _strHtml = "";
            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.MBoxMessage.Text = _strHtml;
            ModalPopupExtender1.Show();
            if (ScriptManager1 != null) ScriptManager1.SetFocus(MBoxOK);
        }

        /// <summary>
        /// The title goes ahead of the list, separated by a line break; the icon and the title
        /// label are not changed.
        /// </summary>
        public void Show(string i_Title, ArrayList i_listStr)
        {
            string _strHtml;

            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.MBoxMessage.Text = i_Title + "<br />" + _strHtml;
            ModalPopupExtender1.Show();
            if (ScriptManager1 != null) ScriptManager1.SetFocus(MBoxOK);
        }

        /// <summary>
        /// The text is set first, because fcnSetBoxType ends by opening the popup.
        /// </summary>
        public void Show(string i_strMessage, MessageBoxType boxType)
        {
            this.MBoxMessage.Text = i_strMessage;
            this.fcnSetBoxType(boxType);
        }

        public void Show(ArrayList i_listStr, MessageBoxType boxType)
        {
            string _strHtml = "";
            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.MBoxMessage.Text = _strHtml;
            this.fcnSetBoxType(boxType);
        }

        /// <summary>
        /// No overload resets ForeColor, so a color set here stays on the label for later Show
        /// calls.
        /// </summary>
        public void Show(string i_strMessage, MessageBoxType boxType, System.Drawing.Color boxColor)
        {
            this.MBoxMessage.Text = i_strMessage;
            this.MBoxMessage.ForeColor = boxColor;
            this.fcnSetBoxType(boxType);
        }

        public void Show(ArrayList i_listStr, MessageBoxType boxType, System.Drawing.Color boxColor)
        {
            string _strHtml = "";
            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.MBoxMessage.Text = _strHtml;
            this.MBoxMessage.ForeColor = boxColor;
            this.fcnSetBoxType(boxType);
        }

        /// <summary>
        /// Every typed Show overload ends here: it sets the icon and title for the type, then opens
        /// the popup and moves focus.
        /// </summary>
        private void fcnSetBoxType(MessageBoxType boxType)
        {
            string strIcon = "";
            // A value outside the five listed cases leaves strIcon empty, so the image URL ends at
            // the folder.
            switch (boxType)
            {
                case MessageBoxType.Info:
                    strIcon = "Info.jpg";
                    break;
                case MessageBoxType.Error:
                    strIcon = "Error.jpg";
                    break;
                case MessageBoxType.Warning:
                    strIcon = "Warning.jpg";
                    break;
                case MessageBoxType.Tip:
                    strIcon = "Tip.gif";
                    break;
                case MessageBoxType.Question:
                    strIcon = "Question.jpg";
                    break;
            }

            MBoxImage.ImageUrl = "~/Images/MessageBox/" + strIcon;
            string Title = "";
            // Requires the gstrLanguage session entry. Only the exact name vi-VN selects the
            // Vietnamese titles; any other value falls back to English.
            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                switch (boxType)
                {
                    case MessageBoxType.Info:
                        Title = "Thông báo";
                        break;
                    case MessageBoxType.Error:
                        Title = "Lỗi";
                        break;
                    case MessageBoxType.Warning:
                        Title = "Cảnh báo";
                        break;
                    case MessageBoxType.Tip:
                        Title = "Hướng dẫn";
                        break;
                    case MessageBoxType.Question:
                        Title = "Xác nhận";
                        break;
                }
            }
            else
            {
                switch (boxType)
                {
                    case MessageBoxType.Info:
                        Title = "Message";
                        break;
                    case MessageBoxType.Error:
                        Title = "Error";
                        break;
                    case MessageBoxType.Warning:
                        Title = "Warning";
                        break;
                    case MessageBoxType.Tip:
                        Title = "Tip";
                        break;
                    case MessageBoxType.Question:
                        Title = "Question";
                        break;
                }
            }

            MBoxTitle.Text = Title;
            ModalPopupExtender1.Show();
            // Focus is set only when a ScriptManager has been assigned to the field.
            if (ScriptManager1 != null) ScriptManager1.SetFocus(MBoxOK);
		}

        #endregion
    }
}
