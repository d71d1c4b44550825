''' <summary>
''' The selection window, opened at the URL that the control's select button carries, in the caller's browser session
''' </summary>
Public Class SelectionWindowTests

    ''' <summary>
    ''' Takes the window URL from the select button's onclick, cut at the next apostrophe. It then
    ''' applies the replacements as old/new pairs in order and opens the result in a Browser that
    ''' shares the page's client. Sharing the client is what lets the page see the Session keys the
    ''' window sets.
    ''' </summary>
    Private Shared Function OpenWindow(ByVal page As Browser, ByVal control As String, ParamArray replacements() As String) As Browser
        Dim url As String = Regex.Match(page.Attribute(control & "_uxSelect", "onclick"), "(/app/UserControls/RecordSelector\.aspx[^']*)'").Groups(1).Value
        For index As Integer = 0 To replacements.Length - 1 Step 2
            url = url.Replace(replacements(index), replacements(index + 1))
        Next
        Dim window As New Browser(page)
        window.Open(url)
        Return window
    End Function

    Private Shared Function ListedNames(ByVal window As Browser) As String
        Dim names As New List(Of String)
        ' Only data rows carry ondblclick, which Page_PreRender sets, so the header row is
        ' skipped. The first rendered cell is taken because hidden cells are not rendered.
        For Each row As Match In Regex.Matches(window.Html, "<tr ondblclick[^>]*>\s*<td>([^<]*)</td>")
            names.Add(row.Groups(1).Value)
        Next
        Return String.Join(",", names)
    End Function

    <Fact>
    Public Sub DoubleClickedRowComesBackToTheOpeningPage()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        Dim window As Browser = OpenWindow(page, "uxCustomer")
        Assert.Contains("<th scope=""col"">Name</th><th scope=""col"">City</th>", window.Html)
        Assert.Equal("Ada Brandt,Bruno Keller,Chiara Russo,Dmitri Orlov", ListedNames(window))
        ' Row index 1 gives Select$1, and the apostrophes in the handler are HTML-encoded.
        Assert.Contains("<tr ondblclick=""__doPostBack(&#39;uxGrid&#39;,&#39;Select$1&#39;)""", window.Html)
        ' Posting the event target and argument does what the double-click's __doPostBack does.
        ' SelectedIndexChanged re-reads the rows, takes row 1 (Bruno Keller), stores it in Session
        ' and writes the script that submits the opener.
        window.Submit("__EVENTTARGET", "uxGrid", "__EVENTARGUMENT", "Select$1")
        Assert.Contains("window.opener.document.forms[0].submit(); window.close();", window.Html)
        ' Resubmitting the page stands for the opener form submit that the window's script would
        ' trigger.
        page.Submit()
        Assert.Equal("Bruno Keller", page.Attribute("uxCustomer_uxValue", "value"))
        Assert.Equal("ValuesReturned city=Zurich;customerid=2;name=Bruno Keller.", page.Text("log"))
        Assert.Equal("2|Bruno Keller|Bruno Keller|True", page.Text("state"))
    End Sub

    <Fact>
    Public Sub WindowHidesTheNumberedColumns()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        ' VisibleColumns=N is the ",n," case, which turns off the name check. HideColumnsGrid=0,2
        ' then hides cells 0 and 2, CustomerID and City in SELECT order, leaving only Name.
        Dim window As Browser = OpenWindow(page, "uxCustomer", "VisibleColumns=Name%2cCity", "VisibleColumns=N", "HideColumnsGrid=N", "HideColumnsGrid=0,2")
        Assert.Contains("<th scope=""col"">Name</th>" & vbLf & vbTab & vbTab & "</tr>", window.Html)
        Assert.Equal("Ada Brandt,Bruno Keller,Chiara Russo,Dmitri Orlov", ListedNames(window))
    End Sub

    <Fact>
    Public Sub SearchFindsTheRowsWhoseTextHoldsIt()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        ' With fillRecordsInitially=False, Page_Load skips ShowRows, so the grid is empty until a
        ' search is run.
        Dim window As Browser = OpenWindow(page, "uxCustomer", "fillRecordsInitially=True", "fillRecordsInitially=False")
        Assert.Contains("id=""uxSearchText""", window.Html)
        Assert.Equal("", ListedNames(window))
        ' The text reaches SQL only as the value of @p0, %o'%, so the apostrophe simply matches no
        ' row and raises no error.
        window.Submit("uxSearchText", "o'", "uxFind", "Search")
        Assert.Equal("", ListedNames(window))
        ' %ri% is tried against every text column: Dmitri Orlov matches on the name, and Bruno
        ' Keller matches on the city Zurich.
        window.Submit("uxSearchText", "ri", "uxFind", "Search")
        Assert.Equal("Bruno Keller,Dmitri Orlov", ListedNames(window))
        ' The emptied box does not matter here, because SelectedIndexChanged re-reads the rows
        ' with the search kept in ViewState, "ri". Row 1 of that list is therefore Dmitri Orlov,
        ' id 4.
        window.Submit("uxSearchText", "", "__EVENTTARGET", "uxGrid", "__EVENTARGUMENT", "Select$1")
        page.Submit()
        Assert.Equal("4|Dmitri Orlov|Dmitri Orlov|True", page.Text("state"))
        Assert.DoesNotContain("id=""uxSearchText""", OpenWindow(page, "uxCustomer", "ShowSearchBox=True", "ShowSearchBox=False").Html)
    End Sub

    <Fact>
    Public Sub WithoutAutoPostBackTheWindowReturnsTextAndValue()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        Dim onclick As String = page.Attribute("uxQuick_uxSelect", "onclick")
        Assert.StartsWith("var strReturn = new Array(2); strReturn=window.showModalDialog('/app/UserControls/RecordSelector.aspx?", onclick)
        Assert.Contains("document.getElementById('uxQuick_uxValue').value=strReturn[0];", onclick)
        Assert.Contains("document.getElementById('uxQuick_uxDataField').value=strReturn[1];", onclick)
        Dim window As New Browser(page)
        window.Open(Regex.Match(onclick, "showModalDialog\('([^']*)'").Groups(1).Value)
        ' Select$2 picks the third row. The window returns the pair as [text, value], and the
        ' onclick copies it into uxValue and uxDataField.
        window.Submit("__EVENTTARGET", "uxGrid", "__EVENTARGUMENT", "Select$2")
        Assert.Contains("window.returnValue = [""Chiara Russo"", ""3""]; window.close();", window.Html)
    End Sub

    <Fact>
    Public Sub AnotherConnectionServesTheLookupAndTheWindow()
        Dim page As New Browser
        page.Open("/app/tests/Other.aspx")
        Assert.Equal("Olga Other", page.Attribute("uxOther_uxValue", "value"))
        ' The window opens Database with the connectionString parameter, so it lists the rows of
        ' the Other connection.
        Assert.Contains("&connectionString=Other'", page.Attribute("uxOther_uxSelect", "onclick"))
        Dim window As Browser = OpenWindow(page, "uxOther")
        Assert.Contains("<td>Olga Other</td>", window.Html)
        Assert.DoesNotContain("Ada Brandt", window.Html)
        page.Click("uxOther$uxClear")
        ' Clearing the control keeps the connection in the URL.
        Assert.Contains("&connectionString=Other'", page.Attribute("uxOther_uxSelect", "onclick"))
    End Sub

End Class
