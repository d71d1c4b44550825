<%@ Page Language="VB" AutoEventWireup="false" Inherits="UserControls_RecordSelector" EnableEventValidation="false" %>
<html>
<head runat="server">
    <title>Select a record</title>
    <base target="_self" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:Panel ID="uxSearch" runat="server" DefaultButton="uxFind">
            <asp:TextBox ID="uxSearchText" runat="server" />
            <asp:Button ID="uxFind" runat="server" Text="Search" />
        </asp:Panel>
        <asp:GridView ID="uxGrid" runat="server" />
        <asp:Literal ID="uxScript" runat="server" />
    </form>
</body>
</html>
