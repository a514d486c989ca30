<%@ Page Language="VB" MasterPageFile="~/Indent/IndentHome.master" AutoEventWireup="false"
    CodeBehind="StoreRequisitionEntry.aspx.vb" Inherits="Indent_StoreRequisitionEntry" EnableEventValidation="false" %>

<asp:Content ID="cntHead" ContentPlaceHolderID="MasterHead" runat="Server">
    <script type="text/javascript" src="../Js/Requisition.js?V=13.0"></script>
</asp:Content>
<asp:Content ID="cntMainpanel" ContentPlaceHolderID="DoctorContentPlaceHolder" runat="Server">
    <h1 style="font-size: small;">Requisition No <span id="spnReqNo" runat="server">New</span></h1>
    <p>Store
        <asp:DropDownList ID="ddlStore" runat="server" DataTextField="PSC_DESC" DataValueField="ST_CODE" AppendDataBoundItems="true">
            <asp:ListItem Value="">Select</asp:ListItem>
        </asp:DropDownList></p>
    <p>Priority
        <asp:RadioButtonList ID="rblPriority" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
            <asp:ListItem Selected="True">High</asp:ListItem>
            <asp:ListItem>Low</asp:ListItem>
        </asp:RadioButtonList></p>
    <p>Requested By
        <asp:TextBox ID="txtRequestBy" runat="server" MaxLength="100" /></p>
    <asp:Button ID="btnSave" runat="server" Text="Save" CssClass="NewButton" />
</asp:Content>
