<%@ Page Title="Theo dõi tra soát qua CIGATEWAY" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CIGATEWAY_Monitoring.Web.frmLetterGWMonitoring" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Xem" Value="tsbView"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtDate" runat="server" MaxLength="10" OnTextChanged="txtDate_TextChanged"></asp:TextBox>
            <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="MaskedEditExtender1" ControlToValidate="txtDate" Display="Dynamic" />
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDate" />
            <asp:Label ID="lblTypeLetter" runat="server" Text="Loại tin"></asp:Label>
            <asp:DropDownList ID="ddlTypeLetter" runat="server" OnSelectedIndexChanged="ddlTypeLetter_SelectedIndexChanged"></asp:DropDownList>
            <asp:HiddenField ID="hidFileTypeO" runat="server" />
            <asp:HiddenField ID="hidFileTypeI" runat="server" />
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0" OnActiveTabChanged="TabContainer1_ActiveTabChanged1">
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcess" runat="server" HeaderText="File đi">
                    <ContentTemplate>
                        <asp:Panel ID="rgbOutgoingFile" runat="server" GroupingText="Danh sách file">
                            <asp:Label ID="Label7" runat="server" Text="Giao dịch thành công:"></asp:Label>
                            <asp:Label ID="lblTotalSucc_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label5" runat="server" Text="Giao dịch lỗi:"></asp:Label>
                            <asp:Label ID="lblTotalErr_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label1" runat="server" Text="Tổng số file:"></asp:Label>
                            <asp:Label ID="lblTotalOutFile" runat="server"></asp:Label>
                            <asp:GridView ID="dgvOutgoingFile" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="FILE_NAME,PROCESSINGTIME" Width="100%"
                                OnRowDataBound="dgvOutgoingFile_RowDataBound" OnPageIndexChanging="dgvOutgoingFile_PageIndexChanging" OnSelectedIndexChanged="dgvOutgoingFile_SelectedIndexChanged">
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
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số tin" />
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
                        <asp:Panel ID="rgbOutgoingTrx" runat="server" GroupingText="Danh sách tin của file">
                            <asp:GridView ID="dgvOutgoingTransaction" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,SERIAL_NO,TRX_TYPE" Width="100%"
                                OnRowDataBound="dgvOutgoingTransaction_RowDataBound" OnPageIndexChanging="dgvOutgoingTransaction_PageIndexChanging" OnSelectedIndexChanged="dgvOutgoingTransaction_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:ButtonField CommandName="Select" DataTextField="SERIAL_NO" HeaderText="Số hiệu" />
                                    <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại tin" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số bút toán gốc<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("RELATION_NO_ORG") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="O_CI_CODE_ORG" HeaderText="Ngân hàng gửi lệnh gốc" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblR_CI_CODE" runat="server" Text='<%# Eval("R_CI_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số tiền gốc<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("AMOUNT_ORG") %></ItemTemplate>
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
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số tin" />
                                    <asp:BoundField DataField="SUCC_CNT" HeaderText="Thành công" />
                                    <asp:BoundField DataField="ERR_CNT" HeaderText="Lỗi" />
                                    <asp:BoundField DataField="CREATE_TIME" HeaderText="Thời gian tạo" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                        <asp:Panel ID="rgbIncomingTrx" runat="server" GroupingText="Danh sách tin của file">
                            <asp:GridView ID="dgvIncomingTransaction" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,SERIAL_NO,TRX_TYPE" Width="100%"
                                OnRowDataBound="dgvIncomingTransaction_RowDataBound" OnPageIndexChanging="dgvIncomingTransaction_PageIndexChanging" OnSelectedIndexChanged="dgvIncomingTransaction_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneInTrans" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField HeaderText="STT" />
                                    <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại tin" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số hiệu<br /><asp:TextBox ID="txtSerianNo" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lbtSERIAL_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("SERIAL_NO") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số hiệu gốc<br /><asp:TextBox ID="txtSerial_No_Org" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("SERIAL_NO_ORG") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng gửi<br /><asp:TextBox ID="txtOCICode" runat="server" AutoPostBack="true" OnTextChanged="txtSerianNo_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblO_CI_CODE" runat="server" Text='<%# Eval("O_CI_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <%-- The filter handlers also keep an amount filter (txtInAMT); letters have none, so it stays hidden. --%>
                                        <HeaderTemplate>Nội dung<asp:TextBox ID="txtInAMT" runat="server" Visible="false"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("LETTER_CONTENT") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="CHECK_CODE" HeaderText="Trạng thái" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcessByDB" runat="server" HeaderText="Tra soát đi qua CSDL">
                    <ContentTemplate>
                        <asp:Label ID="Label3" runat="server" Text="Tổng số tin:"></asp:Label>
                        <asp:Label ID="lblTotalOutTrx" runat="server"></asp:Label>
                        <asp:GridView ID="grvOutgoingProcessByDB" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,SERIAL_NO,TRX_TYPE" Width="100%"
                            OnRowDataBound="grvOutgoingProcessByDB_RowDataBound" OnPageIndexChanging="grvOutgoingProcessByDB_PageIndexChanging" OnSelectedIndexChanged="grvOutgoingProcessByDB_SelectedIndexChanged">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="STT" />
                                <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" />
                                <asp:TemplateField>
                                    <HeaderTemplate>Số bút toán gốc<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO_ORG") %>'></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại tin" />
                                <asp:TemplateField>
                                    <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("R_CI_CODE") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số tiền gốc<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("AMOUNT_ORG") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboOutTrxStatus" runat="server" AutoPostBack="true" OnSelectedIndexChanged="OutgoingProcessByDB_TextChanged"></asp:DropDownList></HeaderTemplate>
                                    <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgIncomingProcessByDB" runat="server" HeaderText="Tra soát đến qua CSDL">
                    <ContentTemplate>
                        <asp:Label ID="Label4" runat="server" Text="Tổng số tin:"></asp:Label>
                        <asp:Label ID="lblTotalInTrx" runat="server"></asp:Label>
                        <asp:GridView ID="grvIncomingProcessByDB" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,SERIAL_NO,TRX_TYPE" Width="100%"
                            OnRowDataBound="grvIncomingProcessByDB_RowDataBound" OnPageIndexChanging="grvIncomingProcessByDB_PageIndexChanging" OnSelectedIndexChanged="grvIncomingProcessByDB_SelectedIndexChanged">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOneInTrans" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="STT" />
                                <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại tin" />
                                <asp:TemplateField>
                                    <HeaderTemplate>Số hiệu<br /><asp:TextBox ID="txtSerianNo" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><asp:LinkButton ID="lbtSERIAL_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("SERIAL_NO") %>'></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số hiệu gốc<br /><asp:TextBox ID="txtInSerial_No_Org" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("SERIAL_NO_ORG") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Ngân hàng gửi<br /><asp:TextBox ID="txtOCICode" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("O_CI_CODE") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <%-- The filter handlers also keep an amount filter (txtInAMT); letters have none, so it stays hidden. --%>
                                    <HeaderTemplate>Nội dung<asp:TextBox ID="txtInAMT" runat="server" Visible="false"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("LETTER_CONTENT") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField DataField="CHECK_CODE" HeaderText="Trạng thái" />
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
