<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsPostBack Then
            uxOther.SelectedValue = "1"
        End If
    End Sub
</script>
<html>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxOther" runat="server" ConnectionString="Other" SelectQuery="SELECT CustomerID, Name FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" />
    </form>
</body>
</html>
