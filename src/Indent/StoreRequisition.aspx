<%@ Page Language="VB" MasterPageFile="~/Indent/IndentHome.master" AutoEventWireup="false"
    CodeBehind="StoreRequisition.aspx.vb" Inherits="Indent_StoreRequistion" EnableEventValidation="false" %>

<%@ Register Src="~/UIComponents/ToolBar.ascx" TagName="ToolBar" TagPrefix="Toolbar" %>
<%@ Register Src="~/UIComponents/Alerts.ascx" TagName="Alerts" TagPrefix="Alert" %>
<asp:Content ID="cntHead" ContentPlaceHolderID="MasterHead" runat="Server">
    <script type="text/javascript" src="../Js/Requisition.js?V=13.0"></script>
    <script type="text/javascript">
        var mediatorName = 'Indent Tray';


        var DocScreen = '';
        if (DocScreen == '' && '<%=Request("App")%>') {
                //SetDocScreen('App');
            }
            else {
                //  SetDocScreen('<%=Request("callTo")%>');
        }

    </script>
</asp:Content>
<asp:Content ID="cntMainpanel" ContentPlaceHolderID="DoctorContentPlaceHolder" runat="Server">
      
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>

            <div id="divLoadStatus" class="divLoadStatus" style="display: none;">
                Refreshing....
            </div>
            <asp:UpdateProgress ID="divLoadMessage" runat="server">
                <ProgressTemplate>
                    <div class="divNormalMessage">
                        Processing.. Please Wait...
                    </div>
                </ProgressTemplate>
            </asp:UpdateProgress>
             <input type="hidden" id="hdnIndentOucode" value="" runat="server" />
            <input type="hidden" id="hdnView" value="" runat="server" />
            <input type="button" id="btnRefresh" style="display: none" runat="server" />
            <input type="hidden" id="hidPageType" runat="server" />
            <input type="hidden" id="hidReqType" runat="server" clientidmode="Static" />
            <input type="hidden" id="hdnFilter" clientidmode="Static" runat="server" />
            <input type="button" id="btnLoadSumm" style="display: none;" clientidmode="Static"
                runat="server" />
            <div style="display: none;">
                <input type="hidden" id="hidTodayDate" value='<%=DateTime.Today.ToString("dd/MM/yyyy")%>' />
            </div>

            <div id="DivContent">
                <div id="divOuter" style="">
                    <div id='DivDashBoardIP' class='LGShadow  LGBorder'>
                        <div id="DivMainCont" style="width: 100%; box-sizing: border-box;" runat="server">
                            <h1 style="" id="heading1">
                                <input type="hidden" id="hidserdocode" runat="server" />
                                <span id="Span1" class="" style="cursor: default; margin-left: 10px; padding-right: 25px; font-size: small;" runat="server">From</span>
                                <input type="text" class="serchdateclass" runat="server" id="txtFromDate" readonly="readonly" style="width: 65px; position: relative;" placeholder="From Date" title="From Date" />
                                <span id="Span2" class="" style="cursor: default; margin-left: 10px; padding-right: 25px; font-size: small;" runat="server">To</span>
                                <input type="text" class="serchdateclass" runat="server" id="txtToDate" readonly="readonly" style="width: 65px; position: relative;" placeholder="To Date" title="To Date" />
                                
                                <input type="button" id="ImgPendingSearch" title="Click to search" value="Search [Alt+R]" accesskey="R"
                                    class="NewButton" style="width: 93px; height: 24px; padding: 3px; margin-left: 6px;" runat="server" />
                            </h1>
                        </div>
                        <div class="InnerHeight" style="width: auto; box-sizing: border-box; margin-top: 2px;">
                            <asp:Repeater runat="server" ID="RptItemDetails">
                                <HeaderTemplate>
                                                    <table style="width: 100%;"><tr><th>
                                                          <label id="lblHead" runat="server">
                                                            Store
                                                        </label> </TD>
                                                        </TH>
                                                        </TR> </TABLE>
                                                    <table style="width: 100%;">
                                                      
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr onclick="getSrcSlno(this);" title='Click on the row to get Requisition Details'>
                                        <td style="width: 3%;">
                                            <%#Container.ItemIndex + 1%>
                                            </span>
                                            <input id="hdnSlNo" type="hidden" runat="server" value='<%#Container.DataItem("SRLNO")%>' />
                                            <input id="hdnSrcSlno" type="hidden" runat="server" value='<%#Container.DataItem("SRC_SLNO")%>' />
                                        </td>
                                        <td style="width: 9%;">
                                            <%#Container.DataItem("SR_NO")%>
                                            <input id="hidReqNo" type="hidden" runat="server" value='<%#Container.DataItem("SR_NO")%>' />
                                        </td>
                                        <td style="width: 9%;">
                                            <%#Container.DataItem("SRD_DATE")%>
                                            <input id="hidpickdate" type="hidden" runat="server" value='<%#Container.DataItem("SRD_DATE")%>' />
                                        </td>
                                        <td style="width: 9%; word-wrap: break-word; white-space: normal; word-break: break-all;">
                                            <%#StrConv(Container.DataItem("PSC_DESC"), VbStrConv.ProperCase)%>
                                            <input id="hidstcode" type="hidden" runat="server" value='<%#Container.DataItem("ST_CODE")%>' />
                                            <input id="hidstname" type="hidden" runat="server" value='<%#Container.DataItem("PSC_DESC")%>' />
                                        </td>
                                        <td style="width: 9%; word-wrap: break-word; white-space: normal; word-break: break-all; display: none;">
                                            <%#StrConv(Container.DataItem("OUC_DESC"), VbStrConv.ProperCase)%>
                                            <input id="hidouname" type="hidden" runat="server" value='<%#Container.DataItem("OUC_DESC")%>' />
                                        </td>
                                        <td style="width: 9%; word-wrap: break-word; white-space: normal; word-break: break-all;">
                                            <%#IIf(IsDBNull(Container.DataItem("SRC_REQUEST")), "", Container.DataItem("SRC_REQUEST"))%>
                                            <input id="hiduscode" type="hidden" runat="server" value='<%#Container.DataItem("US_CODE")%>' />
                                            <input id="hidusname" type="hidden" runat="server" value='<%#IIf(IsDBNull(Container.DataItem("SRC_REQUEST")), "", Container.DataItem("SRC_REQUEST"))%>' />
                                        </td>
                                        <td style="width: 9%; word-wrap: break-word; white-space: normal; word-break: break-all;">
                                            <%#IIf(Container.DataItem("SRD_PRIORITY") = "High", "<span class='Legend LGShadow Priority'><b>High</b></span>", "<span class='Legend LGShadow LowPriority'><b>Low</b></span>")%>
                                        </td>
                                        <td class='' style="width: 2%">
                                            <asp:ImageButton ImageUrl="../Img/Edit.png" runat="server" ApplyStyleSheetSkin="true"
                                                Style="padding: 2px;margin-top:1px;" CommandName="EditRow" CssClass="NewButton" 
                                                ID="ListingimgEdit" ToolTip="Edit Request" CommandArgument='<%#Container.DataItem("SRC_SLNO")%>' />
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                        </div>
                    </div>
                    <div id="DivPendingRequest" runat="server" visible="false">
                        <h1></h1>
                        <div style="overflow-y: auto; overflow-x: none;" class="InnerHeight">
                        </div>
                    </div>
                </div>
                <div class='SummaryMain'>
                    <div class="SummaryCount" id="divHigReq" runat="server" onclick="LoadSummInfo('H',this);">
                        0
                    </div>
                    <div class='SummaryNote' onclick="LoadSummInfo('H',this);">
                        High Priority Requests
                    </div>
                </div>
                <div class='SummaryMain'>
                    <div class="SummaryCount" id="divLowReq" runat="server" onclick="LoadSummInfo('L',this);">
                        0
                    </div>
                    <div class='SummaryNote' onclick="LoadSummInfo('L',this);">
                        Low Priority Requests
                    </div>
                </div>
                <div class='SummaryMain'>
                    <div class="SummaryCount" id="divtotReq" runat="server" onclick="LoadSummInfo('A',this);">
                        0
                    </div>
                </div>
                <div id="IpStatusbar" runat="server" style="width: 100%;">
                    <input type="button" id="btSave" accesskey="N" value="Add New [Alt+N]" style="float: right; margin-top: 3px; margin-right: 29px; height: 26px; width: 111px;"
                        class="NewButton btnAddNew " runat="server" />
                </div>
                <div id="PendingStatusBar" runat="server" style="width: 100%; display: none">
                    <div class="Legend LGShadow">
                        <input type="radio" name="radsearch" id="RdpendingAll" class="radclass"
                            style="vertical-align: middle; display: none;" checked="true" runat="server" />
                        <input type="radio" name="radsearch" id="RdpendingOp"
                            class="radclass" style="vertical-align: middle; display: none;" runat="server" />
                        <input type="radio" name="radsearch" id="RdpendingInhouse"
                            class="radclass" style="vertical-align: middle; display: none;" runat="server" />
                        <input type="radio" name="radsearch" class="radclass" id="RdPendingIp"
                            style="vertical-align: middle; display: none;" runat="server" />
                        <input type="radio" name="radsearch" id="radpendingHp"
                            class="radclass" style="vertical-align: middle; display: none;" runat="server" />
                            <label for="DoctorContentPlaceHolder_radpendingHp" style="vertical-align: middle">
                                <b>HP</b></label><span class="Datacount" id="HPCount" runat="server"></span>
                        <input type="radio" name="radsearch" id="radpendinvvip" class="radclass"
                            style="vertical-align: middle; display: none;" runat="server" />
                            <label for="DoctorContentPlaceHolder_radpendinvvip" style="vertical-align: middle">
                                <b>VVIP</b></label><span class="Datacount" id="VVIPCount" runat="server"></span>
                        <input type="radio" name="radsearch" id="radpendingvip" class="radclass"
                            style="vertical-align: middle; display: none;" runat="server" />
                            <label for="DoctorContentPlaceHolder_radpendingvip" style="vertical-align: middle">
                                <b>VIP</b></label><span class="Datacount" id="VIPCount" runat="server"></span>
                        </div>
                    </div>
                </div>
            <asp:Button ID="btnFilter" Text="Dummy" Style="display: none" ApplyStyleSheetSkin="true"
                runat="server" />
            <input type="hidden" id="hidPatNo" runat="server" />
            <input type="hidden" id="hidPkCode" runat="server" />
            <input type="hidden" id="hidTabParam" runat="server" />
            <asp:Button ID="btniP" Text="Dummy" Style="display: none" ApplyStyleSheetSkin="true"
                runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
