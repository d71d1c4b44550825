<%@ Control Language="VB" AutoEventWireup="false" Inherits="PELRAVIAControls_RecordSelector" %>
<base target="_self" />
<table cellpadding="0" cellspacing="0">
    <tr>
        <td style="width: 0px; height: 24px;" valign="middle">
            <asp:TextBox ID="uxValue" runat="server" Width="150px"></asp:TextBox></td>
        <td style="width: 0px; height: 24px" valign="middle">
            <asp:TextBox ID="uxtextField" Width="0px" runat="server"></asp:TextBox></td>
        <td style="width: 0px; height: 24px" valign="middle">
            <asp:TextBox ID="uxDataField" Width="0px" runat="server"></asp:TextBox></td>
        <td align="right" style="width: 0px; height: 24px;" valign="middle">
            <asp:Image ID="uxSelect" SkinID="grid_Select" runat="server" ImageUrl="~/App_Themes/bank_theme1/Images/grid_select.gif" /></td>
        <td align="right" style="height: 24px" valign="middle">
            <asp:ImageButton ID="uxClick" CausesValidation="False" runat="server" SkinID="RecordSelector_Click" ImageUrl="~/App_Themes/bank_theme1/Images/RecordSelector_Click.png" /></td>
        <td align="right" style="width: 0px; height: 24px;" valign="middle">
            <asp:Image ID="uxNew" runat="server" SkinID="grid_new" ImageUrl="~/App_Themes/bank_theme1/Images/Grid_New.gif" /></td>
        <td align="right" style="width: 0px; height: 24px; text-align: center;" valign="middle">
            <asp:ImageButton ID="uxClear" Width="0px" runat="server" CausesValidation="False"
                ImageUrl="~/App_Themes/bank_theme1/Images/Grid_Refresh.gif" /></td>
        <td align="right" style="text-align: center" nowrap="noWrap">
            <asp:HyperLink ID="uxLink" runat="server" Font-Size="8pt" Visible="False">[uxLink]</asp:HyperLink></td>
    </tr>
</table>
