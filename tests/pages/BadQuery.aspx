<%@ Page Language="VB" Theme="bank_theme1" %>
<%@ Register TagPrefix="uc" TagName="RecordSelector" Src="~/UserControls/PelraviaRecordSelector.ascx" %>
<html>
<body>
    <form id="form1" runat="server">
        <uc:RecordSelector ID="uxBroken" runat="server" SelectQuery="SELECT Nothing FROM NoSuchTable" />
    </form>
</body>
</html>
