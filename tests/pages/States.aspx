<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<script runat="server">
    Sub Vetoed_Initialize(ByRef cancel As Boolean, ByRef messageText As String)
        cancel = True
        messageText = "Pick a branch first"
    End Sub

    Sub Enable_Click(ByVal sender As Object, ByVal e As EventArgs)
        uxDisabled.Enabled = True
    End Sub
</script>
<html>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxVetoed" runat="server" SelectQuery="SELECT CustomerID, Name FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" OnInitialize="Vetoed_Initialize" />
        <uc:RecordSelector ID="uxDisabled" runat="server" SelectQuery="SELECT CustomerID, Name FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" Enabled="False" />
        <asp:Button ID="uxEnable" runat="server" Text="Enable" OnClick="Enable_Click" />
    </form>
</body>
</html>
