/*
 * Builds, as strings, the HTML and JavaScript a page needs to sign messages with a token object in
 * the browser, in two forms: one signs a single text box, the other signs every checked row of a
 * list. Each builder optionally starts with palm-vein capture markup and a gated fcnSign entry
 * point. It then writes values from fcnGetENVControl, fcnGetSUB_CERT, fcnGetUSER_CERT and
 * fcnGetMessage into script globals. The emitted fcnSignIKEY checks the token once per page load,
 * signs, writes the signature into a field and, in some modes, triggers an ASP.NET postback. Both
 * builders only return the string; the caller must place it in the page.
 */
using System.Web;
using System.Web.UI;
using System.Data.SqlClient;
using System.Net.Mail;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Security;
using System.Security.Cryptography;
using System.Xml.Serialization;

namespace CITAD.Common
{
    public partial class clsCommon
    {
        #region Public Shared
        /// <summary>
        /// Returns the markup and script for signing the one message held in the text box whose
        /// client ID is txtESIGN_MESSAGE_ClientID; on success the signature is written into the
        /// text box whose client ID is txtESIGN_CONTENT_ClientID. i_strUSER_ID and i_strCI_ID
        /// select the certificate whose ID and contents are embedded. The page must expose
        /// document.forms[0].objIKEY, and in palm-vein mode also document.forms[0].ActiveXPSC,
        /// because the script reaches both through the first form.
        /// </summary>
        public static string fcnRegisterFunctionSIGN(string i_strUSER_ID, string i_strCI_ID, string i_strCI_DATE, string txtESIGN_MESSAGE_ClientID, string txtESIGN_CONTENT_ClientID, bool i_blUSE_PALMVEIN)
        {
            // Built by appending in order: the opening script tag is added in one of the branches
            // below and the closing tag sits in the last literal, so the fragments only form valid
            // markup when all of them are appended in this sequence.
            string strScript = "";
            // Both branches define fcnSign, the entry point the page calls; only the palm-vein
            // branch puts a gate in front of signing.
            if (i_blUSE_PALMVEIN)
            {
                // The string from fcnPALMVIEN_RegisterOCX is placed first, outside the script tag
                // opened on the next line.
                strScript += fcnPALMVIEN_RegisterOCX();
                strScript += @"<script type=""text/javascript"">";
                // In palm-vein mode fcnSign signs only when PALMVEIN_CHECK is true. While it is
                // false, a call captures a sample from ActiveXPSC. A return code of 0 sends
                // objVein.veinData to PageMethods.fcnCheckVein with fcnPalmVeinResult as the
                // callback, any other code shows PV101, and an exception shows PV102 with the
                // error. PALMVEIN_CHECK starts false and nothing in this script sets it. fcnSign
                // returns false on every path, so the approval postback in this mode is the
                // explicit __doPostBack added after a successful signature.
                strScript += @"
                var PALMVEIN_CHECK = false;
                function fcnSign()
                {
                    if(PALMVEIN_CHECK)
                    {
                        fcnSignIKEY();
                    }
                    else
                    {
                        var getVein; // Lấy mẫu vein từ thiết bị
                        var objVein = this.document.forms[0].ActiveXPSC;
                        try
                        {
                            getVein = objVein.CaptureVeinData();
                            if(getVein == 0) // Lấy mẫu vein từ thiết bị thành công
                            {
                                PageMethods.fcnCheckVein(objVein.veinData, fcnPalmVeinResult);
                            }
                            else
                            {
                                // Lấy mẫu vein từ đầu đọc không thành công
                                alert(PV101);
                            }
                        }
                        catch(err)
                        {
                            alert('Palmvein' + PV102 + err);
                            //return 3;
                        }
                    }
                    return false;
                }";
            }
            else
            {
                // Without palm vein, fcnSign hands back whatever fcnSignIKEY returns: false on
                // every failure and undefined after a successful signature. An inline event
                // handler that returns this value therefore cancels the default action only on
                // failure.
                strScript += @"<script type=""text/javascript"">";
                strScript += @"
                function fcnSign()
                {
                    return fcnSignIKEY();
                }";
            }
            // Empty defaults; each one is overwritten in the block below before it is written into
            // the script.
            string strIKEY_PROVIDER = "";
            string strMULTI_APP = "";
            string strSERIAL_NUMBER = "";
            string strSUB_CERT = "";
            // Copied unchanged from i_strCI_DATE into the TRX_DATE script variable, which the
            // browser compares with ObjIKey.DateExpiry using >. When both sides are strings, that
            // comparison goes character by character (for example '9' > '10' is true), so both
            // must use the same fixed-width, most-significant-first format for the expiry test to
            // order them correctly.
            string strTRX_DATE = "";
            string strCERT_CONTENT = "";
            {
                #region GET INFO
                //Ngày GD
                strTRX_DATE = i_strCI_DATE;

                //IKEY PROVIDER
                strIKEY_PROVIDER  = fcnGetENVControl("IKEY_PROVIDER");

                //SUB_CERT
                //MULTI_APP (CƠ CHẾ KÝ KÉP)
                strMULTI_APP = fcnGetMULTI_APP(i_strUSER_ID) == true ? "1" : "0";

                // Both lookups are dereferenced without a null check, so a null result from either
                // one surfaces as a NullReferenceException to the caller of this method instead of
                // producing a script.
                Core.Domain.TBLCERT_INFO objSUB_CERT = fcnGetSUB_CERT();
                Core.Domain.TBLCERT_INFO objUSER_CERT = fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);
                strSUB_CERT = objSUB_CERT.CONTENTS;
                // The user certificate's ID becomes SERIAL_NUMBER, which the script passes to
                // CheckIkey, and its CONTENTS become CERT_CONTENT.
                strSERIAL_NUMBER = objUSER_CERT.ID;
                strCERT_CONTENT = objUSER_CERT.CONTENTS;
                #endregion
            }
            // Localized texts from fcnGetMessage and the values gathered above become script
            // globals. MULTI_APP is emitted as the literal '1', and that is what SignMessage
            // receives. IS_CHECKED makes the token checks run only once per page load: after
            // CheckIkey, the expiry test and VerifyIkeyCert have all passed, later calls go
            // straight to SignMessage. If CheckIkey throws while SERIAL_NUMBER is empty, result
            // stays undefined, no case matches, and checking continues with the expiry test.
            strScript += @"


                //====================================================================
                //MESSAGE
                var MSG250 = '" + fcnGetMessage("MSG250") + @"';//Lỗi mở Store của Windows
                var MSG251 = '" + fcnGetMessage("MSG251") + @"';//Không tìm thấy khóa ký trong IKEY
                var MSG252 = '" + fcnGetMessage("MSG252") + @"';//Không kết nối được với thiết bị IKEY
                var MSG256 = '" + fcnGetMessage("MSG256") + @"';//Ikey hết hạn
                var MSG253 = '" + fcnGetMessage("MSG253") + @"';//Không thực hiện khởi tạo biến lấy nội dung SubCert
                var MSG254 = '" + fcnGetMessage("MSG254") + @"';//Lỗi lấy dữ liệu từ nội dung SubCert
                var MSG255 = '" + fcnGetMessage("MSG255") + @"';//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                var MSG257 = '" + fcnGetMessage("MSG257") + @"';//Lỗi khởi tạo hàm Hash SHA1
                var MSG258 = '" + fcnGetMessage("MSG258") + @"';//Lỗi hash dữ liệu
                var MSG259 = '" + fcnGetMessage("MSG259") + @"';//Lỗi khởi tạo hàm ký
                var MSG260 = '" + fcnGetMessage("MSG260") + @"';//Lỗi hàm ký
                var MSG261 = '" + fcnGetMessage("MSG261") + @"';//Lỗi thiết lập lại trạng thái ký mỗi lần phải nhập password
                var MSG262 = '" + fcnGetMessage("MSG262") + @"';//xảy ra lỗi trong quá trình ký
                var MSG263 = '" + fcnGetMessage("MSG263") + @"';//Lỗi chữ ký rỗng
                var MSG621 = '" + fcnGetMessage("MSG621") + @"';//Sai PIN
                var MSG517 = '" + fcnGetMessage("MSG517") + @"';//Hãy tắt trình duyệt và thử lại chức năng.

                //====================================================================

                var IKEY_PROVIDER   = '" + strIKEY_PROVIDER + @"';
                var SERIAL_NUMBER   = '" + strSERIAL_NUMBER + @"';
                var TRX_DATE        = '" + strTRX_DATE + @"';
                var MULTI_APP       = '1';//'" + strMULTI_APP + @"';
                var SUB_CERT        = '" + strSUB_CERT + @"';
                var CERT_CONTENT    = '" + strCERT_CONTENT + @"';

                var PIN             = '';
                var OP_MULTI_APP    = '';

                var txtESIGN_MESSAGE_ClientID = '" + txtESIGN_MESSAGE_ClientID + @"';
                var txtESIGN_CONTENT_ClientID = '" + txtESIGN_CONTENT_ClientID + @"';

                var IS_CHECKED      = false;

                function fcnSignIKEY()
                {
                    try
                    {
                        var ESIGN_CONTENT;
                        var ESIGN_MESSAGE   = document.getElementById(txtESIGN_MESSAGE_ClientID).value.replace(/\r\n/g,'\r');

                        var ObjIKey         = this.document.forms[0].objIKEY;
                        var result;         //kết quả kiểm tra
                        if(!IS_CHECKED)
                        {
                            //==================================================================
                            //Kiểm tra sự hợp lệ của ikey
                            //result = ObjIKey.CheckIkey(IKEY_PROVIDER, SERIAL_NUMBER);
                            try
                            {
                                result = ObjIKey.CheckIkey(SERIAL_NUMBER);
                            }
                            catch(err)
                            {
                                if(SERIAL_NUMBER != '')
                                {
                                    alert('Lỗi khởi tạo đối tượng đọc ikey, kiểm tra lại browser');
                                    return false;
                                }
                            }
                            switch(result)
                            {
                                case -1:
                                    alert(MSG250);//Lỗi mở Store của Windows
                                    return false;
                                    break;
                                case -2:
                                    alert(MSG251);//Không tìm thấy khóa ký trong IKEY
                                    return false;
                                    break;
                                case -3:
                                    alert(MSG252);//Không kết nối được với thiết bị IKEY
                                    return false;
                                    break;                                
                            }
                            //==================================================================
                            //Kiểm tra ngày hết hạn của ikey
                            if(TRX_DATE > ObjIKey.DateExpiry)
                            {
                                alert(MSG256);//Ikey hết hạn
                                return false;
                            }
                            //==================================================================
                            //Kiểm tra SUB_CERT
                            result = ObjIKey.VerifyIkeyCert(SUB_CERT);
                            switch(result)
                            {
                                case -1:
                                    alert(MSG253);//Không thực hiện khởi tạo biến lấy nội dung SubCert
                                    return false;
                                    break;
                                case -2:
                                    alert(MSG254);//Lỗi lấy dữ liệu từ nội dung SubCert
                                    return false;
                                    break;
                                case -3:
                                    alert(MSG255);//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                                    return false;
                                    break;
                            }

                            IS_CHECKED = true;
                        }
                        //==================================================================
                        //Kiểm tra PIN
                        //if(PIN == '' || OP_MULTI_APP != '1')
                        //{
                        //    var rValue = fcnShowPOPUP_ENTER_PIN();
                        //    if(rValue == undefined)
                        //    {
                        //        return false;
                        //    }
                        //    PIN = rValue[0];
                        //    OP_MULTI_APP = rValue[1];
                        //}
                        //==================================================================
                        //Ký tin điện
                        //result = ObjIKey.SignMessage(ESIGN_MESSAGE, OP_MULTI_APP, PIN);
                        result = ObjIKey.SignMessage(ESIGN_MESSAGE, MULTI_APP);
                        switch(result)
                        {
                            case -1:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG250);//Không mở được Store của Windows
                                return false;
                                break;
                            case -2:
                                alert(MSG252);//Không kết nối được IKEY
                                return false;
                                break;
                            case -3:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG257);//Lỗi khởi tạo hàm Hash SHA1
                                return false;
                                break;
                            case -4:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG258);//Lỗi hash dữ liệu
                                return false;
                                break;
                            case -5:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG259);//Lỗi khởi tạo hàm ký
                                return false;
                                break;
                            case -6:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG260);//Lỗi hàm ký
                                return false;
                                break;
                            case -7:
                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG261);//Lỗi thiết lập lại trạng thái ký mỗi lần phải nhập password
                                return false;
                                break;
                            case -8:
                                alert(MSG621);//Sai PIN
                                return false;
                                break;
                            case -9://Cancel
                                return false;
                                break;
                            case 1:
                                if(ObjIKey.Signature == '')
                                {
                                    alert(MSG262);//Lỗi chữ ký rỗng
                                    return false;
                                }
                                document.getElementById(txtESIGN_CONTENT_ClientID).value = ObjIKey.Signature;";
            // Appended inside the success case right after the signature is written to the content
            // field. In palm-vein mode a successful signature therefore posts back as the control
            // named ctl00$ContentPlaceHolder1$btnApprove; without palm vein nothing is added and
            // the case just breaks. The name is a fixed string, so the page must render that
            // button under exactly that naming path.
            strScript += i_blUSE_PALMVEIN == true ? @"__doPostBack('ctl00$ContentPlaceHolder1$btnApprove','');" : "";
            // Closes the signing switch. Results -1 and -3 to -7 show the code together with
            // MSG263 and MSG517, -2 shows MSG252, -8 shows MSG621, -9 returns false silently, and
            // any unlisted code shows MSG263 and returns false. Any exception, such as a missing
            // message element, is caught and also shows MSG263. Before signing, the message is
            // read with CRLF pairs collapsed to CR, so 'a\r\nb' is signed as 'a\rb'.
            strScript += @"
                                break;
                            default:
                                alert(MSG263);//xảy ra lỗi trong quá trình ký
                                return false;
                                break;
                        }
                    }
                    catch(err)
                    {
                        alert(MSG263);//xảy ra lỗi trong quá trình ký
                        return false;
                    }
                }
            </script>

            ";
            // The caller receives the OCX markup (palm-vein mode only) followed by one complete
            // script block.
            return strScript;
        }
        /// <summary>
        /// Builds the same signing script for a list. Instead of one text box, it signs the message
        /// in column i_intCOL_ESIGN_MESSAGE of every row whose 'chkOne' checkbox is checked. Each
        /// signature goes into column i_intCOL_ESIGN_CONTENT of that row, and the script then posts
        /// back with Menu1 and the argument 'mnuApprove'. The column numbers are emitted as bare
        /// numeric literals.
        /// </summary>
        public static string fcnRegisterFunctionSIGN_LIST(string i_strUSER_ID, string i_strCI_ID, string i_strCI_DATE,
            int i_intCOL_ESIGN_MESSAGE, int i_intCOL_ESIGN_CONTENT, bool i_blUSE_PALMVEIN)
        {
            string strScript = "";
            // Same palm-vein gate as the single-message builder, except that fcnSign returns
            // undefined instead of false and the capture-error alert omits the 'Palmvein' prefix.
            if (i_blUSE_PALMVEIN)
            {
                strScript += fcnPALMVIEN_RegisterOCX();
                strScript += @"<script type=""text/javascript"">";
                strScript += @"
                var PALMVEIN_CHECK = false;
                function fcnSign()
                {
                    if(PALMVEIN_CHECK)
                    {
                        fcnSignIKEY();
                    }
                    else
                    {
                        var getVein; // Lấy mẫu vein từ thiết bị
                        var objVein = this.document.forms[0].ActiveXPSC;
                        try
                        {
                            getVein = objVein.CaptureVeinData();
                            if(getVein == 0) //Lấy mẫu vein từ thiết bị thành công
                            {
	                            PageMethods.fcnCheckVein(objVein.veinData, fcnPalmVeinResult);
                            }
                            else
                            {
	                            alert(PV101);//Lấy mẫu vein từ đầu đọc không thành công
	                        }
                        }
                        catch(err)
                        {
                            alert(PV102 + err);
                            //return 3;
                        }
                    }
                    return;
                }";
            }
            else
            {
                // fcnSign returns fcnSignIKEY's result, which in the list version is undefined on
                // every path, so callers cannot tell success from failure by the return value.
                strScript += @"<script type=""text/javascript"">";
                strScript += @"
                function fcnSign()
                {
                    return fcnSignIKEY();
                }";
            }
            // Same inputs as the single-message builder; strTRX_DATE is subject to the same
            // string-comparison format rule when checked against the token expiry.
            string strIKEY_PROVIDER = "";
            string strMULTI_APP = "";
            string strSERIAL_NUMBER = "";
            string strSUB_CERT = "";
            string strTRX_DATE = "";
            {
                #region GET INFO
                //Ngày GD
                strTRX_DATE = i_strCI_DATE;

                //IKEY PROVIDER
                strIKEY_PROVIDER = fcnGetENVControl("IKEY_PROVIDER");

                //SUB_CERT
                //MULTI_APP (CƠ CHẾ KÝ KÉP)
                strMULTI_APP = fcnGetMULTI_APP(i_strUSER_ID) == true ? "1" : "0";

                // Dereferenced without null checks, as in the single-message builder; only the
                // subordinate certificate contents and the user certificate ID are written into
                // this script.
                Core.Domain.TBLCERT_INFO objSUB_CERT = fcnGetSUB_CERT();
                Core.Domain.TBLCERT_INFO objUSER_CERT = fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);
                strSUB_CERT = objSUB_CERT.CONTENTS;
                strSERIAL_NUMBER = objUSER_CERT.ID;
                string strCERT_CONTENT = objUSER_CERT.CONTENTS;
                #endregion
            }
            // COL_ESIGN_MESSAGE and COL_ESIGN_CONTENT index into the childNodes of each checked
            // checkbox's grandparent. childNodes counts text and comment nodes as well as
            // elements, so each index must match the real DOM position. The one-time IS_CHECKED
            // token checks match the single-message version but return undefined on failure. The
            // loop visits every form element and signs only checked boxes whose name contains
            // 'chkOne' and whose message is non-empty, reading each message with CRLF collapsed to
            // CR.
            strScript += @"
            
                //====================================================================
                //MESSAGE
                var MSG250 = '" + fcnGetMessage("MSG250") + @"';//Lỗi mở Store của Windows
                var MSG251 = '" + fcnGetMessage("MSG251") + @"';//Không tìm thấy khóa ký trong IKEY
                var MSG252 = '" + fcnGetMessage("MSG252") + @"';//Không kết nối được với thiết bị IKEY
                var MSG256 = '" + fcnGetMessage("MSG256") + @"';//Ikey hết hạn
                var MSG253 = '" + fcnGetMessage("MSG253") + @"';//Không thực hiện khởi tạo biến lấy nội dung SubCert
                var MSG254 = '" + fcnGetMessage("MSG254") + @"';//Lỗi lấy dữ liệu từ nội dung SubCert
                var MSG255 = '" + fcnGetMessage("MSG255") + @"';//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                var MSG257 = '" + fcnGetMessage("MSG257") + @"';//Lỗi khởi tạo hàm Hash SHA1
                var MSG258 = '" + fcnGetMessage("MSG258") + @"';//Lỗi hash dữ liệu
                var MSG259 = '" + fcnGetMessage("MSG259") + @"';//Lỗi khởi tạo hàm ký
                var MSG260 = '" + fcnGetMessage("MSG260") + @"';//Lỗi hàm ký
                var MSG261 = '" + fcnGetMessage("MSG261") + @"';//Lỗi thiết lập lại trạng thái ký mỗi lần phải nhập password
                var MSG262 = '" + fcnGetMessage("MSG262") + @"';//xảy ra lỗi trong quá trình ký
                var MSG263 = '" + fcnGetMessage("MSG263") + @"';//Lỗi chữ ký rỗng
                var MSG264 = '" + fcnGetMessage("MSG264") + @"';//Lỗi khởi tạo biến lấy nội dung cert
                var MSG265 = '" + fcnGetMessage("MSG265") + @"';//Lỗi lấy dữ liệu từ nội dung Cert
                var MSG266 = '" + fcnGetMessage("MSG266") + @"';//Lỗi khởi tạo Provider 
                var MSG267 = '" + fcnGetMessage("MSG267") + @"';//Lỗi import Public Key
                var MSG270 = '" + fcnGetMessage("MSG270") + @"';//Lỗi xác thực chữ ký điện tử
                var MSG621 = '" + fcnGetMessage("MSG621") + @"';//Sai PIN
                var MSG517 = '" + fcnGetMessage("MSG517") + @"';//Hãy tắt trình duyệt và thử lại chức năng.
                //====================================================================
                //Constant column index
                var COL_ESIGN_MESSAGE   = " + i_intCOL_ESIGN_MESSAGE + @";
                var COL_ESIGN_CONTENT   = " + i_intCOL_ESIGN_CONTENT + @";
                //====================================================================
                //Init variant
                var IKEY_PROVIDER   = '" + strIKEY_PROVIDER + @"';
                var SERIAL_NUMBER   = '" + strSERIAL_NUMBER + @"';
                var TRX_DATE        = '" + strTRX_DATE + @"';
                var MULTI_APP       = '1';//'" + strMULTI_APP + @"';
                var SUB_CERT        = '" + strSUB_CERT + @"';

                var PIN             = '';
                var OP_MULTI_APP    = '';

                var IS_CHECKED      = false;

                function fcnSignIKEY()
                {
                    try
                    {
                        var ObjIKey = this.document.forms[0].objIKEY;

                        var result;//kết quả kiểm tra
                        if(!IS_CHECKED)
                        {
                            //==================================================================
                            //Kiểm tra sự hợp lệ của ikey
                            try
                            {
                                result = ObjIKey.CheckIkey(SERIAL_NUMBER);
                            }
                            catch(err)
                            {
                                if(SERIAL_NUMBER != '')
                                {
                                    alert('Lỗi khởi tạo đối tượng đọc ikey, kiểm tra lại browser');
                                    return;
                                }
                            }
                            switch(result)
                            {
                                case -1:
                                    alert(MSG250);//Lỗi mở Store của Windows
                                    return;
                                    break;
                                case -2:
                                    alert(MSG251);//Không tìm thấy khóa ký trong IKEY
                                    return;
                                    break;
                                case -3:
                                    alert(MSG252);//Không kết nối được với thiết bị IKEY
                                    return;
                                    break;
                            }

                            //==================================================================
                            //Kiểm tra ngày hết hạn của ikey
                            if(TRX_DATE > ObjIKey.DateExpiry)
                            {
                                alert(MSG256);//Ikey hết hạn
                                return;
                            }
                            //==================================================================
                            //Kiểm tra SUB_CERT
                            result = ObjIKey.VerifyIkeyCert(SUB_CERT);
                            switch(result)
                            {
                                case -1:
                                    alert(MSG253);//Không thực hiện khởi tạo biến lấy nội dung SubCert
                                    return;
                                    break;
                                case -2:
                                    alert(MSG254);//Lỗi lấy dữ liệu từ nội dung SubCert
                                    return;
                                    break;
                                case -3:
                                    alert(MSG255);//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                                    return;
                                    break;
                            }

                            IS_CHECKED = true;
                        }
                        //==================================================================
                        //Kiểm tra PIN
                        //if(PIN == '' || OP_MULTI_APP != '1')
                        //{
                        //    var rValue = fcnShowPOPUP_ENTER_PIN();
                        //    if(rValue == undefined)
                        //    {
                        //        return;
                        //    }
                        //    PIN = rValue[0];
                        //    OP_MULTI_APP = rValue[1];
                        //}
                        //==================================================================
                        //Ký tin điện
                        //1	Xác thực chữ ký thành công
                        for (var i=0;i<document.forms[0].elements.length;i++) 
                        {
                            var e = document.forms[0].elements[i];
                            if (e.type=='checkbox')
                            {
                                if (e.name.match('chkOne')!=null && e.checked)
                                {
                                    var ESIGN_MESSAGE = e.parentNode.parentNode.childNodes[COL_ESIGN_MESSAGE].childNodes[0].value.replace(/\r\n/g,'\r');
                                    if(ESIGN_MESSAGE != '')
                                    {
                                        //result = ObjIKey.SignMessage(ESIGN_MESSAGE, OP_MULTI_APP, PIN);
                                        result = ObjIKey.SignMessage(ESIGN_MESSAGE, MULTI_APP);
                                        switch(result)
                                        {
                                            case -1:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG250);//Không mở được Store của Windows
                                                return;
                                                break;
                                            case -2:
                                                alert(MSG252);//Không kết nối được IKEY
                                                return;
                                                break;
                                            case -3:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG257);//Lỗi khởi tạo hàm Hash SHA1
                                                return;
                                                break;
                                            case -4:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG258);//Lỗi hash dữ liệu
                                                return;
                                                break;
                                            case -5:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG259);//Lỗi khởi tạo hàm ký
                                                return;
                                                break;
                                            case -6:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG260);//
                                                return;
                                                break;
                                            case -7:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG261);//Lỗi thiết lập lại trạng thái ký mỗi lần phải nhập password
                                                return;
                                                break;
                                            case -8:
                                                alert(MSG621);//Sai PIN
                                                return;
                                                break;
                                            case -9://Cancel
                                            default://other
                                                return;
                                                break;
                                            case 1:
                                                if(ObjIKey.Signature == '')
                                                {
                                                    alert(MSG262);//Lỗi chữ ký rỗng
                                                    return;
                                                }
                                                e.parentNode.parentNode.childNodes[COL_ESIGN_CONTENT].childNodes[0].value = ObjIKey.Signature;
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                        __doPostBack('ctl00$ContentPlaceHolder1$Menu1','mnuApprove');
                    }
                    catch(err)
                    {
                        alert(MSG263);//xảy ra lỗi trong quá trình ký
                        return;
                    }
                }
            </script>

            ";

            // In the emitted loop, the first failed SignMessage returns at once: rows signed
            // earlier keep their signature values, but no postback happens. -9 and any unlisted
            // code return without an alert. Case 1 still matches even though it follows default,
            // because a JavaScript switch tests every case before falling back to default. When
            // the loop finishes, __doPostBack runs even if no row was checked; with zero checked
            // boxes it posts back with every signature field untouched.
            return strScript;
        }
        #endregion
    }
}
