/*
 * Builds browser-side HTML and JavaScript for palm-vein capture and iKey signing, plus some
 * standalone server helpers for a SHA-1 MAC, a bank-ID check and XML serialization and reading.
 * fcnRegisterFunctionSIGN_PALMVEIN emits globals (certificate data, serial number, transaction
 * date, MSG texts) and the signing flow. fcnPALMVIEN_RegisterOCX emits the vein reader object and
 * its PV texts. fcnDV_CreatAutoApp emits an auto-approve handler that reads globals from both, so
 * a page using it needs all three scripts. In the browser, control runs from vein capture to the
 * server page method fcnCheckVein, then to a result callback, then to iKey checks and signing, and
 * finally to a postback.
 */
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.MaHoa;
using NHibernate.Linq;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Web;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
namespace CITAD.Common
{
    public partial class clsCommon
    {
        #region Function support coding

        #region Function support SIGN
        /// <summary>
        /// Thuc hien lam viec voi thiet bi PALMVEIN, Register Function JAVASCRIPT sign message
        /// </summary>
        public static string fcnRegisterFunctionSIGN_PALMVEIN(string i_strUSER_ID, string i_strCI_ID, string i_strCI_DATE
            , string txtESIGN_MESSAGE_ClientID
            , string txtESIGN_CONTENT_ClientID)
        {
            string vScriptRegist = "";
            string strIKEY_PROVIDER = "";
            string strMULTI_APP = "";
            string strSERIAL_NUMBER = "";
            string strDATE = "";
            string strSUB_CERT = "";
            string strCERT_CONTENT = "";

            // The transaction date is emitted as TRX_DATE, and the browser stops signing when
            // TRX_DATE compares greater than the iKey's DateExpiry.
            strDATE = i_strCI_DATE;
            strIKEY_PROVIDER = fcnGetENVControl("IKEY_PROVIDER");
            strMULTI_APP = fcnGetMULTI_APP(i_strUSER_ID)==true ? "1" : "0";

            TBLCERT_INFO objCERT_INFO_SUB;
            // The sub certificate's CONTENTS become SUB_CERT, which the browser passes to
            // VerifyIkeyCert; result -3 there means the key's certificate does not belong to this
            // sub certificate.
            objCERT_INFO_SUB = fcnGetSUB_CERT();

            TBLCERT_INFO objCERT_INFO_INSTANCE;
            // If either lookup returns null, the property reads below throw NullReferenceException
            // before any script is built.
            objCERT_INFO_INSTANCE = fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);

            strSUB_CERT = objCERT_INFO_SUB.CONTENTS;
            // The certificate record's ID is used as the iKey serial number. When it is empty, an
            // exception from CheckIkey in the browser does not stop the flow, because the script
            // alerts and returns only when SERIAL_NUMBER is non-empty.
            strSERIAL_NUMBER = objCERT_INFO_INSTANCE.ID;
            strCERT_CONTENT = objCERT_INFO_INSTANCE.CONTENTS;

            // Verify() captures a sample through the ActiveXPSC object on document.forms[0]. When
            // CaptureVeinData returns 0, it sends objVein.veinData to the page method fcnCheckVein
            // with fcnPalmVeinResult as the callback. Any other return value alerts, and an
            // exception alerts with the error text. Verify always returns false. The callback
            // calls fcnSign only for the string '0'. '1' and '2' alert, and any other value is
            // ignored. Before signing, line breaks in the message field are collapsed from CRLF to
            // CR, so the signed bytes match that form and not the raw field text.
            vScriptRegist = @"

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
                var MSG621 = '" + fcnGetMessage("MSG621") + @"';//Sai PIN
                var MSG517 = '" + fcnGetMessage("MSG517") + @"';//Hãy tắt trình duyệt và thử lại chức năng.

                //====================================================================
                //Init variant
                var IKEY_PROVIDER   = '" + strIKEY_PROVIDER+ @"';
                var SERIAL_NUMBER   = '" + strSERIAL_NUMBER+ @"';
                var TRX_DATE        = '" + strDATE          + @"';
                var MULTI_APP       = '1';//'" + strMULTI_APP    + @"';
                var SUB_CERT        = '" + strSUB_CERT      + @"';
                var CERT_CONTENT    = '" + strCERT_CONTENT  + @"';

                var PIN             = '';
                var OP_MULTI_APP    = '';

                var txtESIGN_MESSAGE_ClientID = '" + txtESIGN_MESSAGE_ClientID + @"';
                var txtESIGN_CONTENT_ClientID = '" + txtESIGN_CONTENT_ClientID + @"';

                var IS_CHECKED      = false;

                function Verify()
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
	                        alert('Lấy mẫu vein từ đầu đọc không thành công');
	                    }
                    }
                    catch(err)
                    {
                        alert('Chức năng này chưa thực hiện được! ' + err);
                        //return 3;
                    }
                    return false;
                }

                function fcnPalmVeinResult(Results)
                {
                    switch(Results)
                    {
                        case '0':
                            fcnSign();
                            break;
                        case '1':
                            alert('1 - có lỗi () ');
                            break;
                        case '2':
                            alert('2 - xác thực palm vein không thành công ');
                            break;
                    }
                }
                function fcnSign()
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
                                document.getElementById(txtESIGN_CONTENT_ClientID).value = ObjIKey.Signature;
                                __doPostBack('ctl00$ContentPlaceHolder1$btnApprove','');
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


            // fcnSign runs the iKey checks only while IS_CHECKED is false. CheckIkey codes -1 to
            // -3, a TRX_DATE past DateExpiry, and VerifyIkeyCert codes -1 to -3 each alert and
            // stop; any other code lets the flow go on. SignMessage returns 1 on success, but an
            // empty Signature still counts as a failure. -2 shows MSG252, -8 shows MSG621, and -9
            // (cancel) stops silently. On success the signature is written into the content
            // control, and __doPostBack fires for ctl00$ContentPlaceHolder1$btnApprove, so the
            // page must keep that control path.
            return vScriptRegist;


        }
        #endregion


        #region function support ikey PALMVEIN and approve MULTI-SIGN
        /// <summary>
        /// Emits the hidden ActiveXPSC object, the PV message texts and a fcnPalmVeinResult
        /// callback. On '0' the callback calls fcnSignIKEY and only then sets the global
        /// PALMVEIN_CHECK, which fcnDV_CreatAutoApp reads to skip a second capture. Codes '1' to
        /// '6' alert with a PV text, and any other code alerts the bare code.
        /// fcnRegisterFunctionSIGN_PALMVEIN also declares fcnPalmVeinResult, so on a page carrying
        /// both, the script block parsed last supplies the definition.
        /// </summary>
        public static string fcnPALMVIEN_RegisterOCX()
        {
            string vScriptRegist;

            // The object is sized 1 by 0 so the control is loaded into the form without taking
            // visible space, and scripts reach it as document.forms[0].ActiveXPSC.
            vScriptRegist = @"

            <object id=""ActiveXPSC"" 
                classid=""CLSID:7A6143A1-163F-4E2A-9308-7BD10D094627"" width=""1"" height=""0"">
            </object>
            <script>
                var PV001 = '" + fcnGetMessage("PV001") + @"';
                var PV002 = '" + fcnGetMessage("PV002") + @"';
                var PV003 = '" + fcnGetMessage("PV003") + @"';
                var PV004 = '" + fcnGetMessage("PV004") + @"';
                var PV005 = '" + fcnGetMessage("PV004") + @"';
                var PV006 = '" + fcnGetMessage("PV006") + @"';
                var PV101 = '" + fcnGetMessage("PV101") + @"';
                var PV102 = '" + fcnGetMessage("PV102") + @"';
                
                function fcnPalmVeinResult(Results)
                {
                    switch(Results)
                    {
                        case '0':
                            fcnSignIKEY();
                            PALMVEIN_CHECK = true;
                            break;
                        case '1':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV001);
                            break;
                        case '2':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV002);
                            break;
                        case '3':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV003);
                            break;
                        case '4':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV004);
                            break;
                        case '5':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV005);
                            break;
                        case '6':
                            alert('[PALMVEIN] error code: ' + Results + ':' + PV006);
                            break;
                        default:
                            alert('[PALMVEIN] error code: ' + Results);
                    }
                }
            </script>
            ";
            
            return vScriptRegist;



        }
        #endregion

        #region DUYET TU DONG
        /// <summary>
        /// Emits fcnChkAutoApproveChange(sender) for an auto-approve checkbox, which keeps the box
        /// checked only after a vein or iKey check passes. It depends on globals from the other two
        /// builders: PALMVEIN_CHECK, PV101, PV102 and the PV texts, plus SERIAL_NUMBER, TRX_DATE,
        /// SUB_CERT, MULTI_APP, IS_CHECKED and the MSG texts.
        /// </summary>
        public static string fcnDV_CreatAutoApp()
        {
            string vScriptRegist = "";
            // Unchecking returns at once. If ActiveXPSC exists and PALMVEIN_CHECK is false, the
            // sample goes to fcnCheckVein with sender as the ASP.NET AJAX user context, so it
            // comes back as the callback's second argument. A capture failure or exception
            // unchecks the box. If PALMVEIN_CHECK is already true, nothing more is checked.
            // Without the device, fcnCheckIkeyAuto runs until it first succeeds, and
            // DV_isFirstCheckIkey caches that success, so later checks in the same page skip the
            // iKey.
            vScriptRegist = @"
            <script>

            var DV_isFirstCheckIkey = false;
            var DV_isFirstCheckPalmvein = true;
            var DV_isCHECK_USER_PIN = false;

            function fcnChkAutoApproveChange(sender)
            {
                var objVein = this.document.forms[0].ActiveXPSC;

                if(!sender.checked) 
                {
                    return;
                }

                if(objVein != undefined) //có sd palmvein
                {
                    if(!PALMVEIN_CHECK)
                    {
                        //Check palmvein
                        var getVein; // Lấy mẫu vein từ thiết bị
                        try
                        {
                            getVein = objVein.CaptureVeinData();
                            if(getVein == 0) // Lấy mẫu vein từ thiết bị thành công
                            {
                                PageMethods.fcnCheckVein(objVein.veinData, fcnCheckPalmVeinResult, null, sender);
                            }
                            else
                            {
                                // Lấy mẫu vein từ đầu đọc không thành công
                                alert(PV101);
                                sender.checked = false;
                            }
                        }
                        catch(err)
                        {
                            alert(PV102 + err);
                            sender.checked = false;
                            //return 3;
                        }
                    }
                }
                else
                {
                    if(!DV_isFirstCheckIkey) //Chưa check ikey
                    {
                        DV_isFirstCheckIkey = fcnCheckIkeyAuto();
                        if(!DV_isFirstCheckIkey)
                        {
                            sender.checked = false;
                        }
                    }
                }
            }

            function fcnCheckIkeyAuto()
            {
                //Check ikey

                //Ký tin điện bất kỳ
                var ESIGN_MESSAGE   = '.';

                var ObjIKey         = this.document.forms[0].objIKEY;
                var result;         //kết quả kiểm tra
                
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
                if(DV_isCHECK_USER_PIN)
                {
                    result = ObjIKey.CheckUserPin(MULTI_APP);
                    switch(result)
                    {
                        case -1:
                            alert(MSG270);//Lỗi xác thực chữ ký điện tử
                            return false;
                            break;
                        case -2:
                            alert(MSG261);//Nhập sai PIN
                            return false;
                            break;
                        case -3://Cancel
                        default://other
                            return false;
                            break;
                        case 1:
                            return true;
                            break;
                    }
                }
                else
                {
                    //Ký tin điện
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
                            return true;
                            break;
                        default:
                            alert(MSG263);//xảy ra lỗi trong quá trình ký
                            return false;
                            break;
                    }
                }
            }

            function fcnCheckPalmVeinResult(Results, sender)
            {
                switch(Results)
                {
                    case '0':
                        PALMVEIN_CHECK = true;
                        if(!DV_isFirstCheckIkey) //Chưa check ikey
                        {
                            DV_isFirstCheckIkey = fcnCheckIkeyAuto();
                            if(!DV_isFirstCheckIkey)
                            {
                                sender.checked = false;
                            }
                        }
                        break;
                    case '1':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV001);
                        break;
                    case '2':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV002);
                        break;
                    case '3':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV003);
                        break;
                    case '4':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV004);
                        break;
                    case '5':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV005);
                        break;
                    case '6':
                        alert('[PALMVEIN] error code: ' + Results + ':' + PV006);
                        break;
                    default:
                        alert('[PALMVEIN] error code: ' + Results);
                }
                if(Results!='0')
                {
                    sender.checked = false;
                }
            }
            
            </script>
            ";

            // fcnCheckIkeyAuto repeats fcnSign's serial, expiry and sub-certificate checks and
            // sets IS_CHECKED. DV_isCHECK_USER_PIN is emitted as false and never set here, so it
            // signs the one-character message '.' only as a presence test and returns true only on
            // result 1; the signature is not stored. fcnCheckPalmVeinResult sets PALMVEIN_CHECK on
            // '0' and then runs the iKey check once. Every other result alerts and unchecks the
            // box.
            return vScriptRegist;
        }
        #endregion

        #region VERIFY MAC
        /// <summary>
        /// Returns a Base64 SHA-1 digest of sContentMsg followed by vFucn. SHA-1 always yields 20
        /// bytes, so the result is always 28 characters ending in a single '='. Any exception is
        /// logged and then thrown on to the caller.
        /// </summary>
        public static string fcnDV_CreateMACBankRight(string sContentMsg, string vFucn)
        {
            try
            {
                string sMac;
                // Order matters: the content comes first, then vFucn. C# concatenation treats a
                // null operand as empty, so two nulls give an empty string, whose hash is still 28
                // characters.
                sMac = sContentMsg + vFucn;

                // UnicodeEncoding defaults to little-endian UTF-16, and GetBytes adds no
                // byte-order mark, so "ABC" becomes 6 bytes. A verifier must hash the same
                // encoding to get the same MAC.
                UnicodeEncoding _ue = new UnicodeEncoding();
                byte[] _hashValue;
                byte[] _signMessage = _ue.GetBytes(sMac);

                System.Security.Cryptography.SHA1CryptoServiceProvider _mySHA = new System.Security.Cryptography.SHA1CryptoServiceProvider();
                _hashValue = _mySHA.ComputeHash(_signMessage);
                return Convert.ToBase64String(_hashValue);
            }
            catch (Exception ex)
            {
                // Failures are logged under the tag fcnCreateMACBankRight.
                fcnWriteLogFile("fcnCreateMACBankRight", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns true when the three characters at zero-based index 2 are "000". For "01000123"
        /// the slice is "000", so the result is true; for "01201123" it is "201", so the result is
        /// false. An ID shorter than five characters makes Substring throw
        /// ArgumentOutOfRangeException, and a null ID throws NullReferenceException.
        /// </summary>
        public static bool fcnDV_VerifyMACBankRight(string sBank_ID)
        {
            bool bRKBank = false;

            if (sBank_ID.Substring(2, 3) == "000")
            {
                bRKBank = true;
            }
            return bRKBank;
        }

        #endregion

        #region function factory form
        /// <summary>
        /// Serializes using the object's runtime type, not T, so a derived instance passed as its
        /// base type keeps its derived members. A null argument throws NullReferenceException at
        /// GetType. Because StringWriter reports UTF-16, the XML declaration in the result says
        /// encoding utf-16.
        /// </summary>
        public static string SerializeObject<T>(T toSerialize)
        {
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();

            XmlSerializer xmlSerializer = new XmlSerializer(toSerialize.GetType());
            // Mapping the empty prefix to the empty namespace stops XmlSerializer from adding xsi
            // and xsd namespace declarations to the root element.
            ns.Add(string.Empty, string.Empty);
            var stringWriter = new StringWriter();
            xmlSerializer.Serialize(stringWriter, toSerialize, ns);

            return stringWriter.ToString();
        }

        /// <summary>
        /// Parses the string into a VST with XmlSerializer. Malformed XML, or a root that does not
        /// match VST, throws InvalidOperationException, which is not caught here. The StringReader
        /// is disposed once deserialization ends.
        /// </summary>
        public static VST DeserializeXMLToObject(string xmlData)
        {
            XmlSerializer ser = new XmlSerializer(typeof(VST));
            VST p;
            using (TextReader tr = new StringReader(xmlData))
            {
                p = (VST)ser.Deserialize(tr);
            }
            return p;
        }

        #region XML

        /// <summary>
        /// Works in two modes. With an empty sSubParentNode, it returns the text of the child
        /// sChildrenNode under the last sParentNode element. Otherwise it fills outList with the
        /// sChildrenNode text of every sSubParentNode element in the document and returns the last
        /// one. Any exception is caught and the value gathered so far is returned, so an empty
        /// result can mean no match or an error.
        /// </summary>
        public static string fcnGetValueXMLTag(string sXML, string sParentNode, string sSubParentNode, string sChildrenNode, ref List<string> outList)
        {
            string sValue = "";
            try
            {
                XmlDocument vXmlDoc = new XmlDocument();
                // With no resolver, DTDs and external entities referenced by the input are not
                // loaded from outside the string.
                vXmlDoc.XmlResolver = null;
                vXmlDoc.LoadXml(sXML);
                // GetElementsByTagName matches at any depth. If nothing matches, the loop is
                // skipped, outList is left as the caller passed it, and the method returns an
                // empty string.
                XmlNodeList vLstParent = vXmlDoc.GetElementsByTagName(sParentNode);
                foreach (XmlNode nodeParent in vLstParent)
                {
                    if (string.IsNullOrEmpty(sSubParentNode))
                    {
                        // The name acts as a relative XPath, so only a direct child named
                        // sChildrenNode matches. Each later parent overwrites sValue: parents
                        // <A><B>1</B></A><A><B>2</B></A> give "2". A parent without that child
                        // makes InnerText throw, and the catch returns the previous parent's
                        // value.
                        sValue = nodeParent.SelectSingleNode(sChildrenNode).InnerText.ToString();
                    }
                    else
                    {
                        // The list is replaced on every parent pass, and the sub-parent search is
                        // document-wide rather than under nodeParent. With three parent matches
                        // the same list is built three times, and the caller receives the last
                        // one.
                        outList = new List<string>();
                        XmlNodeList vLstSubParent = vXmlDoc.GetElementsByTagName(sSubParentNode);
                        foreach (XmlNode nodeSubParent in vLstSubParent)
                        {
                            // If a sub-parent lacks the child, the exception leaves outList
                            // holding only the entries added before it.
                            sValue = nodeSubParent.SelectSingleNode(sChildrenNode).InnerText.ToString();
                            outList.Add(sValue);
                        }
                    }


                }
                return sValue;
            }
            catch (Exception ex)
            {
                // sValue holds the last text read before the failure, or is empty if the failure
                // came first.
                return sValue;
            }

        }

        #endregion

        #endregion

        #endregion

    }
}
