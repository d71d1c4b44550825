''' <summary>
''' The control on a caller's page: what it renders, what it looks up and what it refuses
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' The expected onclick carries every setting of the control as a query-string parameter of the
    ''' window URL, with the commas in the query and the column list encoded as %2c; the last two
    ''' script arguments repeat DialogHeight and DialogWidth, 470 and 600.
    ''' </summary>
    <Fact>
    Public Sub SelectButtonOpensTheWindowWithTheUrlBuiltFromThePage()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        Assert.Equal("javascript:OpenModalDialog('/app/UserControls/RecordSelector.aspx?query=SELECT+CustomerID%2c+Name%2c+City+FROM+Customers" &
                     "&VisibleColumns=Name%2cCity&Datafields=CustomerID|Name&RowReturned=rowReturneduxCustomer&SessionDatafields=DataFieldsReturneduxCustomer" &
                     "&MultiSelection=False&DialogHeight=470&DialogWidth=600&ShowSearchBox=True&HideColumnsGrid=N&fillRecordsInitially=True&autoPostBack=True'," &
                     "'uxSelect','470','600');", page.Attribute("uxCustomer_uxSelect", "onclick"))
        Assert.Equal("Pick a customer", page.Attribute("uxCustomer_uxSelect", "title"))
        Assert.Equal("javascript:openlink('/app/tests/New.aspx');", page.Attribute("uxCustomer_uxNew", "onclick"))
        Assert.Equal("javascript:popupwindow('tests/Link.aspx','600','400');", page.Attribute("uxCustomer_uxLink", "onclick"))
        Assert.NotNull(page.Attribute("uxCustomer_uxClick", "src"))
        ' Text strips tags from the span, so an empty control reads as three empty fields and
        ' False, against 3|Chiara Russo|Chiara Russo|True once a row is set.
        Assert.Equal("|||False", page.Text("state"))
    End Sub

    <Fact>
    Public Sub SettingSelectedValueLooksTheRowUpAndHandsOnEveryColumn()
        Dim page As New Browser
        ' With value=3 the expected log lists every column of the found row, names in lower case
        ' and in alphabetical order: city, customerid, name.
        page.Open("/app/tests/Caller.aspx?value=3")
        Assert.Equal("Chiara Russo", page.Attribute("uxCustomer_uxValue", "value"))
        Assert.Equal("ValuesReturned city=Milan;customerid=3;name=Chiara Russo.", page.Text("log"))
        Assert.Equal("3|Chiara Russo|Chiara Russo|True", page.Text("state"))
        ' A value that matches no row still raises ValuesReturned, with nothing after the word,
        ' and leaves the control in its empty state.
        page.Open("/app/tests/Caller.aspx?value=99")
        Assert.Equal("ValuesReturned .", page.Text("log"))
        Assert.Equal("|||False", page.Text("state"))
        ' On this page the unmatched x leaves uxOther with no value attribute at all, while both
        ' account controls still show Savings.
        page.Open("/app/tests/Other.aspx?value=x")
        Assert.Null(page.Attribute("uxOther_uxValue", "value"))
        Assert.Equal("Savings", page.Attribute("uxAccount_uxValue", "value"))
        Assert.Equal("Savings", page.Attribute("uxAccountKey_uxValue", "value"))
    End Sub

    <Fact>
    Public Sub QueryTheDatabaseRefusesThrowsNamingTheControl()
        Dim page As New Browser
        page.Open("/app/tests/BadQuery.aspx")
        Assert.Equal(HttpStatusCode.InternalServerError, page.Status)
        ' The error page HTML-encodes the apostrophes as &#39;, so the check has to match the
        ' encoded form.
        Assert.Contains("Query provided in &#39;SelectQuery&#39; property of &#39;uxBroken&#39; is not valid.", page.Html)
    End Sub

    <Fact>
    Public Sub ClearButtonEmptiesTheControlOnTheServerOrOnTheClient()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx?value=3")
        ' A missing onclick means uxCustomer's clear button posts back. uxQuick's button instead
        ' empties its three inputs in the browser, shrinks itself to 0px and returns false, so no
        ' postback happens.
        Assert.Null(page.Attribute("uxCustomer_uxClear", "onclick"))
        Assert.Equal("document.getElementById('uxQuick_uxValue').value='';document.getElementById('uxQuick_uxDataField').value='';" &
                     "document.getElementById('uxQuick_uxtextField').value='';document.getElementById('uxQuick_uxClear').style.width='0px';return false;",
                     page.Attribute("uxQuick_uxClear", "onclick"))
        ' Click posts name.x and name.y, which is how ASP.NET recognises an image-button click;
        ' the name takes '$' where the element id takes '_'.
        page.Click("uxCustomer$uxClear")
        Assert.Equal("ValueCleared.", page.Text("log"))
        Assert.Equal("|||False", page.Text("state"))
        Assert.Null(page.Attribute("uxCustomer_uxValue", "value"))
    End Sub

    <Fact>
    Public Sub ActionButtonRaisesActionClick()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        page.Click("uxCustomer$uxClick")
        Assert.Equal("ActionClick.", page.Text("log"))
    End Sub

    <Fact>
    Public Sub RequiredFieldKeepsThePageInvalidWhileTheControlIsEmpty()
        Dim page As New Browser
        page.Open("/app/tests/Caller.aspx")
        ' Submit leaves submit inputs out of the form, so naming uxCheck here is what makes the
        ' post count as a click on that button.
        page.Submit("uxCheck", "Check")
        Assert.Equal("Valid False.", page.Text("log"))
        Assert.Contains("<li>A customer is required</li>", page.Html)
        page.Open("/app/tests/Caller.aspx?value=3")
        page.Submit("uxCheck", "Check")
        Assert.Equal("Valid True.", page.Text("log"))
    End Sub

    <Fact>
    Public Sub VetoShowsTheMessageInsteadOfOpeningTheWindow()
        Dim page As New Browser
        page.Open("/app/tests/States.aspx")
        ' A vetoed control gets a showmessage call in place of OpenModalDialog.
        Assert.Equal("javascript:showmessage('Pick a branch first');", page.Attribute("uxVetoed_uxSelect", "onclick"))
    End Sub

    <Fact>
    Public Sub DisabledControlHasNoSelectActionUntilEnabled()
        Dim page As New Browser
        page.Open("/app/tests/States.aspx")
        ' While the control is disabled, its select button has no onclick and both buttons show
        ' the disabled images.
        Assert.Null(page.Attribute("uxDisabled_uxSelect", "onclick"))
        Assert.EndsWith("/images/Grid_SelectDisabled.gif", page.Attribute("uxDisabled_uxSelect", "src"))
        Assert.EndsWith("/images/Grid_RefreshDisabled.gif", page.Attribute("uxDisabled_uxClear", "src"))
        page.Submit("uxEnable", "Enable")
        ' After the Enable postback, the URL is built from this control's two-column query and the
        ' image name is in lower case.
        Assert.StartsWith("javascript:OpenModalDialog('/app/UserControls/RecordSelector.aspx?query=SELECT+CustomerID%2c+Name+FROM+Customers&", page.Attribute("uxDisabled_uxSelect", "onclick"))
        Assert.EndsWith("/images/grid_select.gif", page.Attribute("uxDisabled_uxSelect", "src"))
    End Sub

End Class
