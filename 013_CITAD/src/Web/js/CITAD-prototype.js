// Client functions that the pages' code-behind attaches to their fields and buttons (CITAD.Master
// includes this file). F2 in a code box opens the list of its codes (showModalDialog); the list
// hands the chosen code back through window.returnValue. Leaving a code box looks the code up
// through the page's own web method and shows its name.

// The site root: this file lies in <root>js/.
var CITAD_ROOT = (function () {
    var arrScripts = document.getElementsByTagName('script');
    var strSrc = arrScripts[arrScripts.length - 1].getAttribute('src');
    return strSrc.substring(0, strSrc.lastIndexOf('js/'));
})();

// The element of the page by its server ID (the content's controls: ctl00_ContentPlaceHolder1_<ID>),
// by its client ID, or the element itself.
function fcnGetElement(i_objID) {
    if (typeof (i_objID) != 'string') return i_objID;
    return document.getElementById(i_objID) || document.getElementById('ctl00_ContentPlaceHolder1_' + i_objID)
        || document.getElementById('ContentPlaceHolder1_' + i_objID);
}

function fcnSetValue(i_strID, i_strValue) {
    var objElement = fcnGetElement(i_strID);
    if (objElement) objElement.value = i_strValue;
}

function fcnSetText(i_strID, i_strText) {
    var objElement = fcnGetElement(i_strID);
    if (objElement) objElement.innerText = i_strText;
}

function fcnTrim(i_strText) {
    return i_strText.replace(/^\s+|\s+$/g, '');
}

// Calls the page's web method with the named arguments; returns its result (null on failure).
function fcnCallPageMethod(i_strMethod, i_objArgs) {
    var objRequest = window.XMLHttpRequest ? new XMLHttpRequest() : new ActiveXObject('Microsoft.XMLHTTP');
    var arrArgs = [];
    for (var strName in i_objArgs) {
        arrArgs.push('"' + strName + '":"' + String(i_objArgs[strName]).replace(/\\/g, '\\\\').replace(/"/g, '\\"') + '"');
    }
    try {
        objRequest.open('POST', window.location.pathname + '/' + i_strMethod, false);
        objRequest.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
        objRequest.send('{' + arrArgs.join(',') + '}');
        if (objRequest.status != 200) return null;
        return eval('(' + objRequest.responseText + ')').d;
    }
    catch (e) {
        return null;
    }
}

// On F2, opens the list at the path (under the site root) and puts the chosen code into the box,
// then runs the box's change handler and i_fcnAfter.
function fcnShowList(i_objText, i_strPath, i_fcnAfter) {
    var objEvent = window.event;
    if (!objEvent || objEvent.keyCode != 113) return true;
    objEvent.returnValue = false;
    var objText = fcnGetElement(i_objText);
    if (!objText || objText.readOnly || objText.disabled) return false;
    var strCode = window.showModalDialog(CITAD_ROOT + i_strPath, window, 'dialogWidth:560px;dialogHeight:480px;status:no;help:no;resizable:yes');
    if (strCode != null && strCode != '') {
        objText.value = strCode;
        if (objText.onchange) objText.onchange();
        if (i_fcnAfter) i_fcnAfter(objText);
    }
    objText.focus();
    return false;
}

// The bank boxes: their server ID, then the name label, the bank ID and the name's hidden copy
// that the page keeps for it, and whether the bank must be a direct member ('1').
var C_arrCI_FIELDS = [
    ['txtRCI_Code', 'lblRCI_Name', 'hidR_CI_ID', 'hidlblRCI_Name', '1'],
    ['txtO_Indirect_Code', 'lblO_Indirect_Name', 'hidO_Indirect_ID', 'hidlblO_Indirect_Name', '0'],
    ['txtRV_Code', 'lblRV_Code_Name', 'hidRV_Code_ID', 'hidlblRV_Code_Name', '0'],
    ['txtR_Indirect_Code', 'lblR_Indirect_Name', 'hidR_Indirect_ID', 'hidlblR_Indirect_Name', '0'],
    ['txtFeeCICode', 'lblFeeCIName', 'hidFeeCI_ID', 'hidlblFeeCIName', '0']
];

// The row of C_arrCI_FIELDS for the box, with the IDs of its row made client IDs as the box's own.
function fcnCIField(i_objText) {
    for (var i = 0; i < C_arrCI_FIELDS.length; i++) {
        var strID = i_objText.id, strName = C_arrCI_FIELDS[i][0];
        if (strID.substring(strID.length - strName.length) != strName) continue;
        var strPrefix = strID.substring(0, strID.length - strName.length), arrField = [];
        for (var j = 0; j < 4; j++) arrField.push(strPrefix + C_arrCI_FIELDS[i][j]);
        arrField.push(C_arrCI_FIELDS[i][4]);
        return arrField;
    }
    return null;
}

// The bank list for a bank box (the receiving bank: direct members only; the fee bank: the fee list).
function fcnShowCIList(i_objText) {
    var objText = fcnGetElement(i_objText);
    var arrField = objText ? fcnCIField(objText) : null;
    var strPath = 'Modules/DanhSachNganHang/CIList.aspx?CICode=' + encodeURIComponent(objText ? fcnTrim(objText.value) : '');
    if (arrField && arrField[4] == '1') strPath += '&Direct=1';
    if (objText && /txtFeeCICode$/.test(objText.id)) strPath = 'Modules/DanhSachNganHang/CIList.aspx?FeeCIList=1';
    return fcnShowList(objText, strPath, fcnShowCIListOnChange);
}

// The bank list for a box of sending banks.
function fcnShowO_CI_List(i_objText) {
    var objText = fcnGetElement(i_objText);
    return fcnShowList(objText, 'Modules/DanhSachNganHang/CIList.aspx?CICode=' + encodeURIComponent(objText ? fcnTrim(objText.value) : ''), null);
}

// The bank list for a box of receiving banks (direct members).
function fcnShowR_CI_List(i_objText) {
    var objText = fcnGetElement(i_objText);
    return fcnShowList(objText, 'Modules/DanhSachNganHang/CIList.aspx?Direct=1&CICode=' + encodeURIComponent(objText ? fcnTrim(objText.value) : ''), null);
}

// Looks the bank code of the box up (fcnGetCI of the page): its ID and name, or the error text as name.
function fcnShowCIListOnChange(i_objText) {
    var objText = fcnGetElement(i_objText);
    var arrField = objText ? fcnCIField(objText) : null;
    if (!arrField) return true;
    var strCode = fcnTrim(objText.value);
    var arrCI = strCode == '' ? ['', ''] : fcnCallPageMethod('fcnGetCI', { i_strCI_Code: strCode, i_strDirect: arrField[4] });
    if (arrCI == null) return true;
    fcnSetValue(arrField[2], arrCI[0]);
    fcnSetText(arrField[1], arrCI[1]);
    fcnSetValue(arrField[3], arrCI[0] == '' ? '' : arrCI[1]);
    return true;
}

// Looks the code of the box up through the page's web method; shows the name (or the error text)
// in the label and keeps it in the label's hidden copy. Returns the method's result.
function fcnShowName(i_strText, i_strMethod, i_strLabel, i_strHidden) {
    var objText = fcnGetElement(i_strText);
    if (!objText) return null;
    var strCode = fcnTrim(objText.value);
    var arrResult = strCode == '' ? ['', ''] : fcnCallPageMethod(i_strMethod, { i_ID: strCode });
    if (arrResult == null) return null;
    fcnSetText(i_strLabel, arrResult[1]);
    fcnSetValue(i_strHidden, arrResult[1]);
    return arrResult;
}

// Payment content (operation type 2).
function fcnShowOPList(i_objText) {
    return fcnShowList(i_objText, 'Modules/DanhSachLoaiNghiepVu/Operation.aspx?bytOp=2', fcnShowOprt2);
}

function fcnShowOprt2() {
    if (fcnShowName('txtOPRT2', 'fcnGetOprt2', 'lblDisplay_OP2', 'hidlblDisplay_OP2') != null) {
        fcnSetValue('F_Old_lblOPRT2', fcnGetElement('hidlblDisplay_OP2').value);
    }
}

// Interbank market: transaction type, currency, valuable papers.
function fcnShowTrxTypeList(i_objText) {
    return fcnShowList(i_objText, 'Popup/frmTrxType.aspx', fcnShowTrxType);
}

function fcnShowTrxType() {
    fcnShowName('txtTrxType', 'fcnGetTrxType', 'lblTrxType', 'hidlblTrxType');
}

function fcnShowCurrencyList(i_objText) {
    return fcnShowList(i_objText, 'Popup/frmCurrency.aspx', fcnShowCurrency);
}

function fcnShowCurrency() {
    fcnShowName('txtCurrency2', 'fcnGetCurrency', 'lblCurrency', 'hidlblCurrency');
}

function fcnShowValuablePapersList(i_objText) {
    return fcnShowList(i_objText, 'Popup/frmValueablePapers.aspx', fcnShowValuablePapers);
}

function fcnShowValuablePapers() {
    fcnShowName('txtValuablePapers', 'fcnGetValuablePapers', 'lblValuablePapers', 'hidlblValuablePapers');
}

// State treasury: the revenue office fills in its name; the administrative area shows only an error.
function fcnShowCQTList(i_objText) {
    var objText = fcnGetElement(i_objText);
    return fcnShowList(objText, 'Popup/frmCQT.aspx?CQTCode=' + encodeURIComponent(objText ? fcnTrim(objText.value) : ''), fcnShowCQT);
}

function fcnShowCQT() {
    var objText = fcnGetElement('txtCQT');
    if (!objText || fcnTrim(objText.value) == '') return;
    var arrCQT = fcnCallPageMethod('fcnGetCQT', { i_ID: fcnTrim(objText.value) });
    if (arrCQT == null || arrCQT[0] == '') {
        if (arrCQT != null && arrCQT[1] != '') alert(arrCQT[1]);
        fcnSetValue('hidlblCQT', '');
        return;
    }
    fcnSetValue('txtTenCQT', arrCQT[1]);
    fcnSetValue('hidlblCQT', arrCQT[1]);
}

function fcnShowDBHCList(i_objText) {
    var objText = fcnGetElement(i_objText);
    return fcnShowList(objText, 'Popup/frmDBHC.aspx?DBHCCode=' + encodeURIComponent(objText ? fcnTrim(objText.value) : ''), fcnShowDBHC);
}

function fcnShowDBHC() {
    var objText = fcnGetElement('txtMaDBHC');
    if (!objText) return;
    var arrDBHC = fcnTrim(objText.value) == '' ? ['', ''] : fcnCallPageMethod('fcnGetDBHC', { i_ID: fcnTrim(objText.value) });
    if (arrDBHC != null) fcnSetText('lblErrDBHC', arrDBHC[1]);
}

// The term (days) is kept as four digits, as the server pads it.
function fcnKyHanOnblur() {
    var objText = fcnGetElement('txtKyHan');
    if (!objText) return;
    var strTerm = fcnTrim(objText.value);
    if (/^\d{1,3}$/.test(strTerm)) strTerm = ('000' + strTerm).substring(strTerm.length - 1);
    objText.value = strTerm;
}

// What is typed into the reference and the payment content is kept in the hidden copies from
// which the server puts them back when the interbank box is switched.
function onKeyUpCommon(i_strType) {
    if (i_strType == 'refer') fcnSetValue('hdf_txtReference', fcnGetElement('txtReference').value);
    else if (i_strType == 'oprt') fcnSetValue('F_Old_txtOPRT2', fcnGetElement('txtOPRT2').value);
}

// The service sets the operation type as the server does: PN/PA/HP credit, LF/HF/HN debit.
function onCboTRX_TYPEChange() {
    var objCbo = fcnGetElement('cboServ_Code');
    if (!objCbo || objCbo.selectedIndex < 0) return;
    var strPrefix = objCbo.options[objCbo.selectedIndex].text.substring(0, 2);
    var strCode = '', strName = '';
    if (objCbo.value == '') { strCode = ''; strName = ''; }
    else if (strPrefix == 'PN' || strPrefix == 'PA' || strPrefix == 'HP') { strCode = opCREDIT; strName = opCREDITname; }
    else if (strPrefix == 'LF' || strPrefix == 'HF' || strPrefix == 'HN') { strCode = opDEBIT; strName = opDEBITname; }
    else return;
    fcnSetValue('txtOPRT1', strCode);
    fcnSetText('lblDisplay_OP1', strName);
    fcnSetValue('hidlblDisplay_OP1', strName);
}

// The relation number in capitals, of the characters its regex attribute allows.
function onTxtRelation_No_blur() {
    var objText = fcnGetElement('txtRelation_No');
    if (!objText) return;
    var objRegex = new RegExp(objText.getAttribute('regex') || '.');
    var strValue = fcnTrim(objText.value).toUpperCase(), strResult = '';
    for (var i = 0; i < strValue.length; i++) {
        if (objRegex.test(strValue.charAt(i))) strResult += strValue.charAt(i);
    }
    objText.value = strResult;
}

// New, Next, Previous and Close: if the order was changed since it was shown, ask (MSG900); on OK
// the order is saved first and the server then goes on as the button named in hidButtonName.
function checkFormChange(i_objButton) {
    var arrInputs = document.getElementsByTagName('input');
    var blnChanged = false;
    for (var i = 0; i < arrInputs.length && !blnChanged; i++) {
        var arrMatch = /^(.*)F_(\w+)$/.exec(arrInputs[i].id);
        if (!arrMatch || arrMatch[2].indexOf('Old_') == 0) continue;
        var objField = document.getElementById(arrMatch[1] + arrMatch[2]);
        if (objField && objField.value != arrInputs[i].value) blnChanged = true;
    }
    fcnSetValue('hidButtonName', '');
    if (!blnChanged || !confirm(MSG900)) return true;
    fcnSetValue('hidButtonName', i_objButton.id);
    fcnGetElement('btnSave').click();
    return false;
}

// The OK of the message box puts the focus on the field the page named in hidFocusControlName.
function onMBoxOK_Click() {
    var objName = fcnGetElement('hidFocusControlName');
    var objControl = objName && objName.value ? document.getElementById(objName.value) : null;
    if (objControl && objControl.focus && !objControl.disabled) objControl.focus();
}

// Approving with e-signing: the order is signed (fcnSign, registered by the page) first.
function onBtnConfirm_Click() {
    return fcnSign();
}

// The rows of the lists light up under the mouse.
function row_ChangeBackColor(row, over) {
    row.style.backgroundColor = over ? '#FFE7A1' : '';
    return true;
}

// A double-click on a row of a list opens it, as the row's select link ("Xem") does.
function row_ondblclick(row) {
    var arrLinks = row.getElementsByTagName('a');
    for (var i = 0; i < arrLinks.length; i++) {
        if (arrLinks[i].href.indexOf('Select$') >= 0) {
            window.location.href = arrLinks[i].href;
            return false;
        }
    }
    return true;
}
