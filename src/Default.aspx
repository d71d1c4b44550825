<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<script runat="server">
    Sub Customer_ValuesReturned(ByVal rowValues As Hashtable)
        Dim pairs As New ArrayList
        For Each key As String In rowValues.Keys
            pairs.Add(key & "=" & rowValues(key).ToString)
        Next
        pairs.Sort()
        uxPicked.Text = String.Join("; ", CType(pairs.ToArray(GetType(String)), String()))
    End Sub
</script>
<html>
<head runat="server">
    <title>Record selector</title>
    <script type="text/javascript" src="UserControls/RecordSelector.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        Customer:
        <uc:RecordSelector ID="uxCustomer" runat="server" SelectQuery="SELECT CustomerID, Name, City FROM Customers"
            DataValueField="CustomerID" DataTextField="Name" OnValuesReturned="Customer_ValuesReturned" />
        <p>Picked: <asp:Label ID="uxPicked" runat="server" /></p>
    </form>
</body>
</html>
