<%@ Page Title="Theo dõi giao dịch xử lý qua CIGATEWAY" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CIGATEWAY_Monitoring.Web.frmCIGateWayProc" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Xem" Value="tsbView"></asp:MenuItem>
                    <asp:MenuItem Text="In báo cáo" Value="tsbReport"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtDate" runat="server" MaxLength="10" OnTextChanged="txtDate_TextChanged"></asp:TextBox>
            <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="MaskedEditExtender1" ControlToValidate="txtDate" Display="Dynamic" />
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0" OnActiveTabChanged="TabContainer1_ActiveTabChanged1">
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcess" runat="server" HeaderText="File đi">
                    <ContentTemplate>
                        <asp:Panel ID="rgbOutgoingFile" runat="server" GroupingText="Danh sách file">
                            <asp:RadioButton ID="rdbOutgoingFiles" runat="server" GroupName="OutgoingFile" Text="File giao dịch đi" Checked="true" OnCheckedChanged="rdbOutgoingFiles_CheckedChanged" />
                            <asp:RadioButton ID="rdbOutgoingFilesResult" runat="server" GroupName="OutgoingFile" Text="File kết quả" />
                            <asp:Label ID="Label7" runat="server" Text="Giao dịch thành công:"></asp:Label>
                            <asp:Label ID="lblTotalSucc_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label5" runat="server" Text="Giao dịch lỗi:"></asp:Label>
                            <asp:Label ID="lblTotalErr_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label1" runat="server" Text="Tổng số file:"></asp:Label>
                            <asp:Label ID="lblTotalOutFile" runat="server"></asp:Label>
                            <asp:GridView ID="dgvOutgoingFile" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="FILE_NAME,PROCESSINGTIME" Width="100%"
                                OnRowDataBound="dgvOutgoingFile_RowDataBound" OnPageIndexChanging="dgvOutgoingFile_PageIndexChanging"
                                OnSelectedIndexChanging="dgvOutgoingFile_SelectedIndexChanging" OnSelectedIndexChanged="dgvOutgoingFile_SelectedIndexChanged">
                                <Columns>
                                    <asp:BoundField HeaderText="STT" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Tên file<br /><asp:TextBox ID="txtOutFile" runat="server"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblFILE_NAME" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("FILE_NAME") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboFileStatus" runat="server"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblFILE_STATUS" runat="server" Text='<%# Eval("FILE_STATUS") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số giao dịch" />
                                    <asp:BoundField DataField="SUCC_CNT" HeaderText="Thành công" />
                                    <asp:TemplateField HeaderText="Lỗi">
                                        <ItemTemplate><asp:Label ID="lblERR_CNT" runat="server" Text='<%# Eval("ERR_CNT") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <ItemTemplate><asp:LinkButton ID="lbtErrorList" runat="server" CommandName="Select" CausesValidation="false" OnClick="lbtErrorList_Click"></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField HeaderText="Thời gian xử lý" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                        <asp:Panel ID="rgbOutgoingTrx" runat="server" GroupingText="Danh sách giao dịch của file">
                            <asp:GridView ID="dgvOutgoingTransaction" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                                OnRowDataBound="dgvOutgoingTransaction_RowDataBound" OnPageIndexChanging="dgvOutgoingTransaction_PageIndexChanging" OnSelectedIndexChanged="dgvOutgoingTransaction_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Loại giao dịch<br /><asp:DropDownList ID="cboOutTrxType" runat="server" AutoPostBack="true" OnSelectedIndexChanged="OutgoingTransaction_TextChanged"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("R_CI_CODE") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboOutTrxStatus" runat="server" AutoPostBack="true" OnSelectedIndexChanged="OutgoingTransaction_TextChanged"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgIncomingProcess" runat="server" HeaderText="File đến">
                    <ContentTemplate>
                        <asp:Panel ID="rgbIncomingFile" runat="server" GroupingText="Danh sách file">
                            <asp:RadioButton ID="rdbIncomingTrx" runat="server" GroupName="IncomingFile" Text="File giao dịch đến" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbIncomingTrx_CheckedChanged" />
                            <asp:RadioButton ID="rdbCompareTrx" runat="server" GroupName="IncomingFile" Text="File đối chiếu" AutoPostBack="true" OnCheckedChanged="rdbCompareTrx_CheckedChanged" />
                            <asp:Label ID="Label2" runat="server" Text="Tổng số file:"></asp:Label>
                            <asp:Label ID="lblTotalInFile" runat="server"></asp:Label>
                            <asp:GridView ID="dgvIncomingFileResult" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="FILE_NAME" Width="100%"
                                OnRowDataBound="dgvIncomingFileResult_RowDataBound" OnPageIndexChanging="dgvIncomingFileResult_PageIndexChanging" OnSelectedIndexChanged="dgvIncomingFileResult_SelectedIndexChanged">
                                <Columns>
                                    <asp:BoundField HeaderText="STT" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Tên file<br /><asp:TextBox ID="txtInFileName" runat="server"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblFILE_NAME" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("FILE_NAME") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="FILE_STATUS" HeaderText="Trạng thái" />
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số giao dịch" />
                                    <asp:BoundField DataField="SUCC_CNT" HeaderText="Thành công" />
                                    <asp:BoundField DataField="ERR_CNT" HeaderText="Lỗi" />
                                    <asp:BoundField DataField="CREATE_TIME" HeaderText="Thời gian tạo" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                        <asp:Panel ID="rgbIncomingTrx" runat="server" GroupingText="Danh sách giao dịch của file">
                            <asp:GridView ID="dgvIncomingTransaction" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                                OnRowDataBound="dgvIncomingTransaction_RowDataBound" OnPageIndexChanging="dgvIncomingTransaction_PageIndexChanging" OnSelectedIndexChanged="dgvIncomingTransaction_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneInTrans" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="SERV_CODE" HeaderText="Mã dịch vụ" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Loại giao dịch<br /><asp:DropDownList ID="cboInTrxType" runat="server"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số hiệu<br /><asp:TextBox ID="txtSerianNo" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("SERIAL_NO") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtInRelationNo" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng gửi<br /><asp:TextBox ID="txtOCICode" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("O_CI_CODE") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtInAMT" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboInTrxStatus" runat="server"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcessByDB" runat="server" HeaderText="Giao dịch đi qua CSDL">
                    <ContentTemplate>
                        <asp:RadioButton ID="rdbGTCDiBangDB" runat="server" GroupName="OutByDB" Text="Giá trị cao" AutoPostBack="true" OnCheckedChanged="rdbGTCDiBangDB_CheckedChanged" />
                        <asp:RadioButton ID="rdbGTTDiBangDB" runat="server" GroupName="OutByDB" Text="Giá trị thấp" AutoPostBack="true" OnCheckedChanged="rdbGTTDiBangDB_CheckedChanged" />
                        <asp:RadioButton ID="rdbTCDiBangDB" runat="server" GroupName="OutByDB" Text="Tất cả" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbTCDiBangDB_CheckedChanged" />
                        <asp:Label ID="Label3" runat="server" Text="Tổng số giao dịch:"></asp:Label>
                        <asp:Label ID="lblTotalOutTrx" runat="server"></asp:Label>
                        <asp:GridView ID="grvOutgoingProcessByDB" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                            OnRowDataBound="grvOutgoingProcessByDB_RowDataBound" OnPageIndexChanging="grvOutgoingProcessByDB_PageIndexChanging" OnSelectedIndexChanged="grvOutgoingProcessByDB_SelectedIndexChanged">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="STT" />
                                <asp:TemplateField HeaderText="Loại giao dịch">
                                    <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("R_CI_CODE") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboOutTrxStatus" runat="server" AutoPostBack="true" OnSelectedIndexChanged="OutgoingProcessByDB_TextChanged"></asp:DropDownList></HeaderTemplate>
                                    <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgIncomingProcessByDB" runat="server" HeaderText="Giao dịch đến qua CSDL">
                    <ContentTemplate>
                        <asp:RadioButton ID="rdbGDChuyentien" runat="server" GroupName="InKind" Text="Giao dịch chuyển tiền" Checked="true" />
                        <asp:RadioButton ID="rdbDLDoiChieuDi" runat="server" GroupName="InKind" Text="Dữ liệu đối chiếu đi" />
                        <asp:RadioButton ID="rdbDLDoiChieuDen" runat="server" GroupName="InKind" Text="Dữ liệu đối chiếu đến" />
                        <br />
                        <asp:RadioButton ID="rdbGTCDenBangDB" runat="server" GroupName="InByDB" Text="Giá trị cao" AutoPostBack="true" OnCheckedChanged="rdbGTCDenBangDB_CheckedChanged" />
                        <asp:RadioButton ID="rdbGTTDenBangDB" runat="server" GroupName="InByDB" Text="Giá trị thấp" AutoPostBack="true" OnCheckedChanged="rdbGTTDenBangDB_CheckedChanged" />
                        <asp:RadioButton ID="rdbTCDenBangDB" runat="server" GroupName="InByDB" Text="Tất cả" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbTCDenBangDB_CheckedChanged" />
                        <asp:Label ID="Label4" runat="server" Text="Tổng số giao dịch:"></asp:Label>
                        <asp:Label ID="lblTotalInTrx" runat="server"></asp:Label>
                        <asp:GridView ID="grvIncomingProcessByDB" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                            OnRowDataBound="grvIncomingProcessByDB_RowDataBound" OnPageIndexChanging="grvIncomingProcessByDB_PageIndexChanging" OnSelectedIndexChanged="grvIncomingProcessByDB_SelectedIndexChanged">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOneInTrans" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="STT" />
                                <asp:TemplateField HeaderText="Loại giao dịch">
                                    <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số hiệu<br /><asp:TextBox ID="txtSerianNo" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("SERIAL_NO") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtInRelationNo" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Ngân hàng gửi<br /><asp:TextBox ID="txtOCICode" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("O_CI_CODE") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtInAMT" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboInTrxStatus" runat="server"></asp:DropDownList></HeaderTemplate>
                                    <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgOutgoingFileResult" runat="server" HeaderText="Kết quả file đi">
                    <ContentTemplate>
                        <asp:Panel ID="Panel1" runat="server" GroupingText="Danh sách file kết quả">
                            <asp:GridView ID="grvOutgoingFileResult" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="FILE_NAME" Width="100%"
                                OnRowDataBound="grvOutgoingFileResult_RowDataBound" OnPageIndexChanging="grvOutgoingFileResult_PageIndexChanging">
                                <Columns>
                                    <asp:BoundField HeaderText="STT" />
                                    <asp:BoundField DataField="FILE_NAME" HeaderText="Tên file" />
                                    <asp:BoundField HeaderText="Thời gian tạo" />
                                    <asp:BoundField DataField="FILE_STATUS" HeaderText="Trạng thái" />
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số giao dịch" />
                                    <asp:BoundField DataField="SUCC_CNT" HeaderText="Thành công" />
                                    <asp:BoundField DataField="ERR_CNT" HeaderText="Lỗi" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                        <asp:Panel ID="Panel2" runat="server" GroupingText="Danh sách giao dịch của file kết quả">
                            <asp:GridView ID="grvTrans_OutgoingFileResult" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                                OnRowDataBound="grvTrans_OutgoingFileResult_RowDataBound" OnPageIndexChanging="grvTrans_OutgoingFileResult_PageIndexChanging" OnSelectedIndexChanged="grvTrans_OutgoingFileResult_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneTrans_ByOutgoingFileResult" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="LinePosition" HeaderText="Dòng" />
                                    <asp:TemplateField HeaderText="Loại giao dịch">
                                        <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="txtOutRelationNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="txtOutRelationNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("R_CI_CODE") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="txtOutRelationNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblAMOUNT" runat="server" Text='<%# Eval("AMOUNT") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField HeaderText="Lý do từ chối">
                                        <ItemTemplate><asp:Label ID="lblRESPONSE_CODE" runat="server" Text='<%# Eval("RESPONSE_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
