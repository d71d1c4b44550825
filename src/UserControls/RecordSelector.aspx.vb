Imports Pelravia.UserControls
Imports Pelravia.Practices.EnterpriseLibrary.Data

''' <summary>
''' The selection window that the record selector opens: lists the rows of its query, and hands the row that is
''' double-clicked back to the opening page through the session keys that the URL names
''' </summary>
''' <remarks>The URL is the one that PELRAVIAControls_RecordSelector.BuildUrl writes</remarks>
Partial Public Class UserControls_RecordSelector
    Inherits System.Web.UI.Page

    Protected uxSearch As Panel
    Protected uxSearchText As TextBox
    Protected WithEvents uxFind As Button
    Protected WithEvents uxGrid As GridView
    Protected uxScript As Literal
    Private _globalFunctions As New GlobalControlFunctions

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        uxSearch.Visible = Request.QueryString("ShowSearchBox") = "True"
        If Not IsPostBack And Request.QueryString("fillRecordsInitially") <> "False" Then
            ShowRows("")
        End If
    End Sub

    Protected Sub uxFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxFind.Click
        ShowRows(uxSearchText.Text.Trim)
    End Sub

    Private Sub ShowRows(ByVal search As String)
        ViewState("search") = search
        uxGrid.DataSource = ReadRows(search)
        uxGrid.DataBind()
    End Sub

    ''' <summary>
    ''' Reads the rows of the query; with search text, those whose text columns contain it
    ''' </summary>
    Private Function ReadRows(ByVal search As String) As DataTable
        Dim connectionString As String = Request.QueryString("connectionString")
        Dim query As String = Replace(Replace(Request.QueryString("query"), "~", "'"), "`", "+")
        Dim db As New Database(connectionString)
        Dim filter As New List(Of String)
        If search <> "" Then
            For Each column As DataColumn In db.ExecuteDataSet(CommandType.Text, _globalFunctions.ReturnValidQuery(query, "", "1 = 0", connectionString)).Tables(0).Columns
                If column.DataType Is GetType(String) Then
                    filter.Add("a.[" & column.ColumnName & "] LIKE @p0")
                End If
            Next
        End If
        Return db.ExecuteDataSet(CommandType.Text, _globalFunctions.ReturnValidQuery(query, "", String.Join(" OR ", filter), connectionString), "%" & search & "%").Tables(0)
    End Function

    ''' <summary>
    ''' Shows the visible columns only, less the numbered ones (counted from 0), and makes a double-click pick the row
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        If uxGrid.HeaderRow Is Nothing Then
            Return
        End If
        Dim visibleColumns As String = "," & Request.QueryString("VisibleColumns").ToLower & ","
        Dim hiddenColumns As String = "," & Request.QueryString("HideColumnsGrid") & ","
        For index As Integer = 0 To uxGrid.HeaderRow.Cells.Count - 1
            Dim name As String = "," & uxGrid.HeaderRow.Cells(index).Text.ToLower & ","
            If (visibleColumns <> ",n," And Not visibleColumns.Contains(name)) Or hiddenColumns.Contains("," & index & ",") Then
                uxGrid.HeaderRow.Cells(index).Visible = False
                For Each row As GridViewRow In uxGrid.Rows
                    row.Cells(index).Visible = False
                Next
            End If
        Next
        For Each row As GridViewRow In uxGrid.Rows
            row.Attributes("ondblclick") = ClientScript.GetPostBackEventReference(uxGrid, "Select$" & row.RowIndex)
            row.Attributes("onmouseover") = "this.style.cursor='hand';"
        Next
    End Sub

    ''' <summary>
    ''' Stores the picked row in the forms that the control's RestoreNewValues reads, then closes the window
    ''' </summary>
    Protected Sub uxGrid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxGrid.SelectedIndexChanged
        Dim row As DataRow = ReadRows(CStr(ViewState("search"))).Rows(uxGrid.SelectedIndex)
        Dim pairs As New List(Of String)
        For Each column As DataColumn In row.Table.Columns
            pairs.Add(column.ColumnName & "~" & row(column).ToString)
        Next
        Dim dataFields() As String = Split(Request.QueryString("Datafields"), "|")
        Dim value As String = row(dataFields(0)).ToString
        Dim text As String = row(dataFields(1)).ToString
        Session(Request.QueryString("RowReturned")) = String.Join("|", pairs.ToArray)
        Session(Request.QueryString("SessionDatafields")) = value & "|" & text
        If Request.QueryString("autoPostBack") = "False" Then
            uxScript.Text = "<script type=""text/javascript"">window.returnValue = [" & HttpUtility.JavaScriptStringEncode(text, True) & ", " & HttpUtility.JavaScriptStringEncode(value, True) & "]; window.close();</script>"
        Else
            uxScript.Text = "<script type=""text/javascript"">window.opener.document.forms[0].submit(); window.close();</script>"
        End If
    End Sub

End Class
