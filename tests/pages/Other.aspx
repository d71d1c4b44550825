<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsPostBack Then
            uxOther.SelectedValue = If(Request.QueryString("value"), "1")
            uxAccount.SelectedValue = "8"
            uxAccountKey.SelectedValue = "a3f09d14-6b2c-4e8d-8f57-c1b2d3e4f5a6"
        End If
    End Sub
</script>
<html>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxOther" runat="server" ConnectionString="Other" SelectQuery="SELECT CustomerID, Name FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" />
        <uc:RecordSelector ID="uxAccount" runat="server" ConnectionString="Other" SelectQuery="SELECT AccountID, Name FROM Accounts"
            DataValueField="AccountID" DataTextField="Name" />
        <uc:RecordSelector ID="uxAccountKey" runat="server" ConnectionString="Other" SelectQuery="SELECT AccountKey, Name FROM Accounts"
            DataValueField="AccountKey" DataTextField="Name" />
    </form>
</body>
</html>
