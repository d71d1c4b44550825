<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsPostBack And Request.QueryString("value") <> Nothing Then
            uxCustomer.SelectedValue = Request.QueryString("value")
        End If
    End Sub

    Sub Customer_ValuesReturned(ByVal rowValues As Hashtable)
        Dim pairs As New ArrayList
        For Each key As String In rowValues.Keys
            pairs.Add(key & "=" & rowValues(key).ToString)
        Next
        pairs.Sort()
        uxLog.Text &= "ValuesReturned " & String.Join(";", CType(pairs.ToArray(GetType(String)), String())) & "."
    End Sub
</script>
<html>
<head runat="server"><title>Caller</title></head>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxCustomer" runat="server" SelectQuery="SELECT CustomerID, Name, City FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" VisibleColumns="Name,City" ShowNewButton="True" NewButtonUrl="tests/New.aspx"
            LinkToUrl="tests/Link.aspx" LinkCaption="Details" ShowActionButton="True" Tooltip="Pick a customer"
            OnValuesReturned="Customer_ValuesReturned" />
        <uc:RecordSelector ID="uxQuick" runat="server" SelectQuery="SELECT CustomerID, Name, City FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" AutoPostBack="False" />
        <span id="log"><asp:Literal ID="uxLog" runat="server" /></span>
        <span id="state"><%= uxCustomer.SelectedValue %>|<%= uxCustomer.SelectedItem %>|<%= uxCustomer.Text %>|<%= uxCustomer.HasValue %></span>
    </form>
</body>
</html>
