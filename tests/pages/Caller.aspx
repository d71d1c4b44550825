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

    Sub Customer_ValueCleared()
        uxLog.Text &= "ValueCleared."
    End Sub

    Sub Customer_ActionClick()
        uxLog.Text &= "ActionClick."
    End Sub

    Sub Check_Click(ByVal sender As Object, ByVal e As EventArgs)
        uxLog.Text &= "Valid " & Page.IsValid & "."
    End Sub
</script>
<html>
<head runat="server"><title>Caller</title></head>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxCustomer" runat="server" SelectQuery="SELECT CustomerID, Name, City FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" VisibleColumns="Name,City" ShowNewButton="True" NewButtonUrl="tests/New.aspx"
            LinkToUrl="tests/Link.aspx" LinkCaption="Details" ShowActionButton="True" Tooltip="Pick a customer"
            RequiredField="True" ErrorMessage="A customer is required" ValidationGroup="customer"
            OnValuesReturned="Customer_ValuesReturned" OnValueCleared="Customer_ValueCleared" OnActionClick="Customer_ActionClick" />
        <asp:Button ID="uxCheck" runat="server" Text="Check" ValidationGroup="customer" OnClick="Check_Click" />
        <asp:ValidationSummary ID="uxErrors" runat="server" ValidationGroup="customer" />
        <uc:RecordSelector ID="uxQuick" runat="server" SelectQuery="SELECT CustomerID, Name, City FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" AutoPostBack="False" AutoPostBackOnClear="False" />
        <span id="log"><asp:Literal ID="uxLog" runat="server" EnableViewState="false" /></span>
        <span id="state"><%= uxCustomer.SelectedValue %>|<%= uxCustomer.SelectedItem %>|<%= uxCustomer.Text %>|<%= uxCustomer.HasValue %></span>
    </form>
</body>
</html>
