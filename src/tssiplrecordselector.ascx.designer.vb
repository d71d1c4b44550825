Option Strict On
Option Explicit On


Partial Public Class PELRAVIAControls_RecordSelector

    '''<summary>
    '''uxValue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxValue As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''uxtextField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxtextField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''uxDataField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxDataField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''uxSelect control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxSelect As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''uxClick control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxClick As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''uxNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxNew As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''uxClear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxClear As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''uxLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxLink As Global.System.Web.UI.WebControls.HyperLink
End Class
