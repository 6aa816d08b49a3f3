/*
 * Builds browser-side JavaScript, returned as a string, that drives digital signing through a
 * key-device object named objIKEY on the page's first form. Each method first gathers server-side
 * values: an environment setting, the sub-certificate contents, the user's certificate ID and
 * contents, and localized messages. It then splices them as quoted literals into a script block.
 * The list variant signs the message in every checked grid row, writes each signature back into
 * that row, then posts back. The income variant checks the device and PIN, verifies an
 * already-signed message kept in hidden fields, and records the outcome in another hidden field.
 * In both scripts IS_CHECKED caches a passed device and certificate check, so those checks run at
 * most once until the page reloads.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using CITAD;
using System.Resources;
using CITAD.Core.Domain;

namespace CITAD.Common
{
    public partial class clsCommon
    {
        /// <summary>
        /// Returns a complete script element that defines fcnSign for approving rows of a grid. The
        /// page must have objIKEY on forms[0]. Row checkboxes must have names containing 'chkOne',
        /// and the cells at the two column indexes must hold an input as their first child.
        /// i_strMenuName becomes the __doPostBack event target, with 'mnuApprove' as the argument,
        /// once every checked row has been signed.
        /// </summary>
        public static string fcnRegisterFunctionSIGN_LIST(string i_strUSER_ID, string i_strCI_ID, string i_strCI_DATE
            , int i_intCOL_ESIGN_MESSAGE, int i_intCOL_ESIGN_CONTENT
            , bool i_blUSE_PALMVEIN, string i_strMenuName)
        {
            // Every local starts empty so that each concatenation below has a defined string even
            // if a lookup leaves it unchanged.
            String strJavascript = "";
            String strIKEY_PROVIDER = "";
            String strMULTI_APP = "";
            String strSERIAL_NUMBER = "";
            String strSUB_CERT = "";
            String strTRX_DATE = "";

            // The date string goes into the script unchanged and is compared there with
            // ObjIKey.DateExpiry using >, so its format must compare correctly against whatever
            // that property returns.
            strTRX_DATE = i_strCI_DATE;
            // The environment setting IKEY_PROVIDER is emitted into the script as the
            // IKEY_PROVIDER variable.
            strIKEY_PROVIDER = fcnGetENVControl("IKEY_PROVIDER");
            // The boolean from fcnGetMULTI_APP is reduced to the text "1" or "0" before it is
            // embedded.
            strMULTI_APP = fcnGetMULTI_APP(i_strUSER_ID) ? "1" : "0";
            // The sub-certificate record supplies SUB_CERT, which the script passes to
            // VerifyIkeyCert. If this returns null, reading CONTENTS below throws a
            // NullReferenceException before any script is built.
            TBLCERT_INFO objGSO_CERT_INFO = fcnGetSUB_CERT();
            // The user's certificate record is looked up by user ID and the i_strCI_ID argument.
            // Its ID becomes SERIAL_NUMBER, which CheckIkey uses to find the matching key on the
            // device.
            TBLCERT_INFO objUSER_CERT_INFO = fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);
            strSUB_CERT = objGSO_CERT_INFO.CONTENTS;
            // An empty ID changes the script's behaviour: if CheckIkey then throws, the catch
            // shows no alert and signing continues with result undefined, which matches no switch
            // case.
            strSERIAL_NUMBER = objUSER_CERT_INFO.ID;
            string strCERT_CONTENT = objUSER_CERT_INFO.CONTENTS;            
  
            // fcnSign aborts with an alert on CheckIkey or VerifyIkeyCert codes -1 to -3, or when
            // TRX_DATE exceeds DateExpiry. It then walks every form element. For each checked
            // 'chkOne' box it climbs to the row (parentNode twice) and reads the message cell,
            // turning CRLF into CR. It signs non-empty messages and writes a result of 1 into the
            // content cell. Unlisted codes, including -9, return silently. JavaScript still
            // matches case 1 even though it follows default. Any failure skips the postback, but
            // rows signed earlier keep their values. childNodes counts whitespace text nodes, so
            // the column indexes depend on the row markup.
            strJavascript += @"

            <script type=""text/javascript"">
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

                function fcnSign()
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
                                            default:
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
                        __doPostBack('" + i_strMenuName + @"','mnuApprove');
                    }
                    catch(err)
                    {
                        alert(MSG263);//xảy ra lỗi trong quá trình ký
                        return;
                    }
                }
            </script>

            ";
      
            // The string already holds the opening and closing script tags, so the caller emits it
            // as it is.
            return strJavascript;
        }

      
        /// <summary>
        /// Returns script markup that defines fcnSign and fcnSignIKEY for checking an incoming
        /// signed message. The four ClientID arguments must be the rendered ids of hidden inputs on
        /// the page. The script reads the approver's certificate, the signature and the message
        /// from three of them and writes '1' or '0' into the result field. i_blUSE_PALMVEIN
        /// decides, at generation time, whether a palm-vein capture step comes first and whether a
        /// successful verification triggers a postback.
        /// </summary>
        public static string fcnRegisterFunctionSIGN_INCOME(string i_strUSER_ID
            , string i_strCI_ID, string i_strCI_DATE
            , string hidUSER_CERT_APPR_ClientID
            , string hidESIGN_CONTENT_ClientID
            , string hidESIGN_MESSAGE_ClientID
            , string hidRESULT_VALID_ESIGN_ClientID
            , bool i_blUSE_PALMVEIN)
        {
            // The string is assembled in pieces. Whichever branch runs below, it appends the
            // opening script tag, and the fragment added later depends on that tag coming first.
            String strJavascript = "";
            // With palm vein on, the output begins with the markup from fcnPALMVIEN_RegisterOCX,
            // placed before the script tag. The fcnSign defined next reads forms[0].ActiveXPSC and
            // the messages PV101 and PV102.
            if (i_blUSE_PALMVEIN) //Yêu cầu dùng đầu đọc vein phải cắm, kích hoạt dịch vụ
            {
                // This output comes before the opening script tag, so it sits outside the script
                // element in the page.
                strJavascript += fcnPALMVIEN_RegisterOCX();
                strJavascript += "<script type=\"text/javascript\">";

                // The first click captures a vein sample. A return of 0 sends objVein.veinData to
                // the page method fcnCheckVein, with fcnPalmVeinResult as the asynchronous
                // callback. Any other return alerts PV101, and an exception alerts PV102 with the
                // error text. Only after PALMVEIN_CHECK becomes true does a click go to
                // fcnSignIKEY. Every path reaches the final return false, so this fcnSign never
                // lets a click handler that returns its value proceed.
                strJavascript += @"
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
                            alert(PV102 + err);
                            //return 3;
                        }
                    }
                    return false;
                }";
            }
            else
            {
                // Without palm vein, the script tag is opened here and fcnSign is a thin wrapper.
                strJavascript += "<script type=\"text/javascript\">";
                // fcnSign hands back fcnSignIKEY's result. That result is false on every failure
                // path and undefined once verification has finished, because the success paths end
                // without a return statement.
                strJavascript += @"
                function fcnSign()
                {
                    return fcnSignIKEY();
                }";
            }

            // These lookups are the same as in the list variant. Here CERT_CONTENT is also
            // embedded as a script variable.
            String strIKEY_PROVIDER = "";
            String strMULTI_APP = "";
            String strSERIAL_NUMBER = "";
            String strSUB_CERT = "";
            String strTRX_DATE = "";
            String strCERT_CONTENT = "";
            strTRX_DATE = i_strCI_DATE;
            strIKEY_PROVIDER = fcnGetENVControl("IKEY_PROVIDER");
            strMULTI_APP = fcnGetMULTI_APP(i_strUSER_ID) ? "1" : "0";
            // If either certificate lookup returns null, the property reads below throw a
            // NullReferenceException before any of the common script is appended.
            TBLCERT_INFO objGSO_CERT_INFO = fcnGetSUB_CERT();
            TBLCERT_INFO objUSER_CERT_INFO = fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);
            strSUB_CERT = objGSO_CERT_INFO.CONTENTS;
            // The user's certificate ID becomes SERIAL_NUMBER for CheckIkey in the generated
            // fcnSignIKEY. If it is empty and CheckIkey throws, the script continues with result
            // undefined instead of alerting.
            strSERIAL_NUMBER = objUSER_CERT_INFO.ID;
            strCERT_CONTENT = objUSER_CERT_INFO.CONTENTS;
            
            // After the cached device checks, CheckUserPin runs on every call. It continues only
            // on 1; -1 and -2 alert, and other codes return false silently. Verification runs only
            // while the result hidden field is empty. The message's CRLF pairs become CR before
            // VerifyMsg. Codes -1 to -6 alert with the code, MSG263 and MSG517. Code -7 and
            // unlisted codes store '0', and 1 stores '1'. After that, later clicks check only the
            // PIN. With palm vein on, the text for case 1 also gets a __doPostBack on the
            // btnApprove control id. The '0' branch adds that text only inside a script comment,
            // so it never runs.
            strJavascript += @"
            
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
                //Init variant
                var IKEY_PROVIDER   = '" + strIKEY_PROVIDER + @"';
                var SERIAL_NUMBER   = '" + strSERIAL_NUMBER + @"';
                var TRX_DATE        = '" + strTRX_DATE + @"';
                var MULTI_APP       = '1';//'" + strMULTI_APP + @"';
                var SUB_CERT        = '" + strSUB_CERT + @"';
                var CERT_CONTENT    = '" + strCERT_CONTENT + @"';

                var PIN             = '';
                var OP_MULTI_APP    = '';

                var hidRESULT_VALID_ESIGN_ClientID  = '" + hidRESULT_VALID_ESIGN_ClientID + @"';
                var hidUSER_CERT_APPR_ClientID      = '" + hidUSER_CERT_APPR_ClientID + @"';
                var hidESIGN_CONTENT_ClientID       = '" + hidESIGN_CONTENT_ClientID + @"';
                var hidESIGN_MESSAGE_ClientID       = '" + hidESIGN_MESSAGE_ClientID + @"';

                var IS_CHECKED      = false;

                function fcnSignIKEY()
                {
                    try
                    {
                        var ESIGN_CONTENT;

                        var ObjIKey         = this.document.forms[0].objIKEY;
                        var result;         //kết quả kiểm tra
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
                        //Xác thực người kiểm soát đến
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
                        result = ObjIKey.CheckUserPin(MULTI_APP);
                        switch(result)
                        {
                            case -1:
                                alert(MSG270);//Lỗi xác thực chữ ký điện tử
                                return false;
                                break;
                            case -2:
                                alert(MSG621);//Nhập sai PIN
                                return false;
                                break;
                            case -3://Cancel
                            default://other
                                return false;
                                break;
                            case 1:
                                break;
                        }
                        //==================================================================
                        //Xác thực tin điện ký
                        var RESULT_VALID_ESIGN = document.getElementById(hidRESULT_VALID_ESIGN_ClientID).value;
                        if(RESULT_VALID_ESIGN == '')
                        {
                            var USER_CERT_APPR = document.getElementById(hidUSER_CERT_APPR_ClientID).value;;
                            var ESIGN_CONTENT_APPR = document.getElementById(hidESIGN_CONTENT_ClientID).value;
                            var ESIGN_MESSAGE_APPR = document.getElementById(hidESIGN_MESSAGE_ClientID).value.replace(/\r\n/g,'\r');

                            result = ObjIKey.VerifyMsg(ESIGN_MESSAGE_APPR, ESIGN_CONTENT_APPR, USER_CERT_APPR);
                            switch(result)
                            {
                                case -1:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG264);//Lỗi khởi tạo biến lấy nội dung cert
                                    return false;
                                    break;
                                case -2:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG265);//Lỗi lấy dữ liệu từ nội dung Cert
                                    return false;
                                    break;
                                case -3:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG266);//Lỗi khởi tạo Provider 
                                    return false;
                                    break;
                                case -4:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG267);//Lỗi import Public Key
                                    return false;
                                    break;
                                case -5:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG257);//Lỗi khởi tạo hàm hash SHA1
                                    return false;
                                    break;
                                case -6:
                                    alert('(' + result + ') ' + MSG263 +' ' + MSG517);//alert(MSG258);//Lỗi thực hiện hash dữ liệu
                                    return false;
                                    break;
                                case -7:
                                default:
                                    document.getElementById(hidRESULT_VALID_ESIGN_ClientID).value = '0';
                                    //alert(MSG270);//Lỗi xác thực chữ ký điện tử" + (i_blUSE_PALMVEIN ? "__doPostBack('ctl00$ContentPlaceHolder1$btnApprove','');" : "") + @"
                                    break;
                                case 1:
                                    document.getElementById(hidRESULT_VALID_ESIGN_ClientID).value = '1';" + (i_blUSE_PALMVEIN ? "__doPostBack('ctl00$ContentPlaceHolder1$btnApprove','');" : "") + @"
                                    break;
                            }
                        }
                    }
                    catch(err)
                    {
                        alert(MSG270);//Lỗi xác thực chữ ký điện tử
                        return false;
                    }
                }
            </script>

            ";
          
            // The returned markup ends with the closing script tag and, when palm vein is on,
            // contains the device registration markup ahead of the opening tag. The caller writes
            // it once per page, so IS_CHECKED and PALMVEIN_CHECK start false on each load.
            return strJavascript;
        }      
    }
}
