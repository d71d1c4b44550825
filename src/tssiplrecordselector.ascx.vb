Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Pelravia.UserControls
Imports Pelravia.Practices.EnterpriseLibrary.Data

Partial Class PELRAVIAControls_RecordSelector
    Inherits System.Web.UI.UserControl

    Private _rowReturned As String = "RowReturned"
    Private _dataFieldsReturned As String = "DataFieldsReturned"
    Private _existingValues As String = "ExistingValues"
    Private _connectionStringValue As String = "connectionString"
    Private _selectedItem As String
    Private _selectedValue As String
    Private _selectQuery As String
    Private _visibleColumns As String
    Private _dataTextField As String
    Private _dataValueField As String
    Private _showTextField As Boolean = True
    Private _enabled As Boolean = True
    Private _width As Integer
    Private _requiredField As Boolean
    Private _errorMessage As String
    Private _toolTip As String = ""
    Private _multiSelection As Boolean
    Private _showNewbutton As Boolean = False
    Private _newButtonLink As String
    Private _dialogHeight As Integer = 470
    Private _dialogWidth As Integer = 600
    Private _showSearchBox As Boolean = True
    Private _hideColumnsGrid As String
    Private _hasValue As Boolean
    Private _fillRecordsInitially As Boolean = True
    Private _fontBold As Boolean = False
    Private _fontSize As FontUnit
    Private _validationGroup As String
    Private _globalFunctions As New GlobalControlFunctions
    Private _scriptOpenModalDialog As String = "javascript:OpenModalDialog('{0}','{1}','{2}','{3}');"
    Private _scriptAlert As String = "javascript:showmessage('{0}');"
    Private _valuesreturned As New Hashtable
    Private _isActionClicked As Boolean = False

    ''' <summary>
    ''' Notifies of the event when the data present in the datagrid with default key is returned to the calling page
    ''' </summary>
    ''' <param name="rowValues">Returns all of the columns of the datarow selected by the user from the selection window</param>
    ''' <remarks>This event is fired when the user double clicks on a row in the selection window and notifies the calling page
    ''' that data is available for use. The row data returned is a hashtable stored in the session variable. The session variable
    ''' will be destroyed after this event has fired</remarks>
    Public Event ValuesReturned(ByVal rowValues As Hashtable)

    ''' <summary>
    ''' Notifies the parent page that selection has commenced 
    ''' </summary>
    ''' <remarks>Indicates that the record selection process has just started.Useful to make an alert before the selection window pops up.
    ''' By setting Cancel variable to True, the popup can be suppressed. By setting messageText, a message can be passed back to the calling
    ''' page to alert the user that window cannot be invoked. If pasing messageText is required, always set Cancel to True</remarks>
    Public Event Initialize(ByRef cancel As Boolean, ByRef messageText As String)

    ''' <summary>
    ''' Fired when current value present in the control is removed
    ''' </summary>
    ''' <remarks>This event is fired only when the user clicks on the "Clear" button provided with the control</remarks>
    Public Event ValueCleared()

    ''' <summary>
    ''' Notifies the parent page that the action link is being clicked on the calling page
    ''' </summary>
    ''' <remarks>This event is fired only when the "Click" button is clicked on the control.</remarks>
    Public Event ActionClick()

    Private _showActionButton As Boolean = False
    Private _readOnly As Boolean = True
    Private _linkToUrl As String
    Private _linkCaption As String
    Private _linkPopupWidth As Integer = 600
    Private _linkPopupHeight As Integer = 400
    Private _autoPostBack As Boolean = True
    Private _autoPostBackOnClear As Boolean = True
    Private _afterSelectClientAction As String
    Private _afterClearClientAction As String
    Private _connectionString As String

    ''' <summary>
    ''' Query to get the data from the database
    ''' </summary>
    ''' <remarks>This property takes the string query as input and returns it to the control to return data. The check for formatting the query
    ''' for non-ambiguous form is performed automatically as return only column would be bind with ID property of the control and visible would be bind with 
    ''' name property of the control and the columns returned would only those which would be suppose to show data.
    ''' This is the most important property which should be set first before any other property</remarks>
    <Browsable(True)> _
    Public Property SelectQuery() As String
        Get
            Return _selectQuery
        End Get
        Set(ByVal value As String)
            If Not _globalFunctions.CheckQuery(value, _connectionString) = String.Empty Then
                _selectQuery = value.Trim & ""
            Else
                Throw New ApplicationException("Query provided in 'SelectQuery' property of '" & Me.ID & "' is not valid.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comma separated column names that you may want to show in the selection window
    ''' </summary>
    ''' <remarks>By setting VisibleColumns, the content of the selection window can be controlled. If not set, all the columns of the 
    ''' select query would be shown in the selection window</remarks>
    <Browsable(True)> _
    Public Property VisibleColumns() As String
        Get
            Return _visibleColumns
        End Get
        Set(ByVal value As String)
            _visibleColumns = value.Trim & ""
        End Set
    End Property

    ''' <summary>
    ''' Datafield to be binded as visible field of the control
    ''' </summary>
    ''' <remarks>The value of the column name specified in this property that is retruned from the database query will be shown in the
    ''' text area of the control. For example if the query is SELECT Name, Email FROM Users and user specifies the DataTextField property
    ''' as "Name" then the Name value will be shown in the text area when the item is selected by the user</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Provide the column name to be bind as visible text for the control")> _
    Public Property DataTextField() As String
        Get
            Return _dataTextField
        End Get
        Set(ByVal value As String)
            _dataTextField = value.Trim & ""
        End Set
    End Property

    ''' <summary>
    ''' Datafield to be binded with hidden field
    ''' </summary>
    ''' <remarks>The DataValueField property works exactly similar to DataTextField but is used usually for masking (i.e. hiding
    ''' the visible value) value present in the TextField. For example, if the TextField is storing users email address, DataValueField
    ''' can be set to UserID</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Provide the column name to be bind as hidden value for the control")> _
    Public Property DataValueField() As String
        Get
            Return _dataValueField
        End Get
        Set(ByVal value As String)
            _dataValueField = value.Trim & ""
        End Set
    End Property

    ''' <summary>
    ''' Whether the control should show a textbox for visible value
    ''' </summary>
    ''' <remarks>This property is used when no visible value is required to be shown.</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set this property to true to render a textbox automatically.")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property ShowTextField() As Boolean
        Get
            Return _showTextField
        End Get
        Set(ByVal value As Boolean)
            _showTextField = value
        End Set
    End Property

    ''' <summary>
    ''' Width of the control's textbox
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("The width of the control")> _
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    ''' <summary>
    ''' Whether the text field of the control is enabled
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("enabled state of the control")> _
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Enabled() As Boolean
        Get

            If uxValue.Attributes("State") = "True" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            uxValue.Enabled = value
            uxClear.Enabled = value
            uxValue.Attributes.Add("State", value.ToString)
            If Not value Then
                uxSelect.Attributes.Remove("onclick")
                uxSelect.ImageUrl = String.Format("~/app_themes/{0}/images/Grid_SelectDisabled.gif", Page.Theme)
                uxClear.ImageUrl = String.Format("~/app_themes/{0}/images/Grid_RefreshDisabled.gif", Page.Theme)
                uxClick.ImageUrl = String.Format("~/app_themes/{0}/images/RecordSelector_ClickDisabled.png", Page.Theme)
                uxClick.Enabled = False
            Else
                uxSelect.ImageUrl = String.Format("~/app_themes/{0}/images/grid_select.gif", Page.Theme)
                uxClear.ImageUrl = String.Format("~/app_themes/{0}/images/grid_Refresh.gif", Page.Theme)
                uxClick.ImageUrl = String.Format("~/app_themes/{0}/images/RecordSelector_Click.png", Page.Theme)
                uxClick.Enabled = True
                uxSelect.Attributes.Add("source", "")
                Page_Load(Me, EventArgs.Empty)
                uxSelect.Attributes.Remove("source")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whether to provide Required Field Validator to the control
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Add Required Field Validator")> _
    Public Property RequiredField() As Boolean
        Get
            Return _requiredField
        End Get
        Set(ByVal value As Boolean)
            _requiredField = value
        End Set
    End Property

    ''' <summary>
    ''' Whether Show New Button is to be rendered with the control which takes the user to the next 
    ''' link entered in NewButtonUrl property
    ''' </summary>
    ''' <remarks>When New button is clicked, the "explicitly=true" command is passed to the 
    ''' calling page which goes into same function
    ''' as that of deleting the value in the control if cancel property for Initialize event for the control is set to False</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Whether to show New button that jumps to the url provided in NewButtonUrl")> _
    Public Property ShowNewButton() As Boolean
        Get
            Return _showNewbutton
        End Get
        Set(ByVal value As Boolean)
            _showNewbutton = value
        End Set
    End Property

    ''' <summary>
    ''' New link pagename
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("The link to be followed when clicked on the New Button")> _
    Public Property NewButtonUrl() As String
        Get
            Return _newButtonLink
        End Get
        Set(ByVal value As String)
            _newButtonLink = value
        End Set
    End Property

    ''' <summary>
    ''' Error message for required field validator if used
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Error message to be shown when validation fails")> _
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Whether to show tooltip to the control
    ''' </summary>
    ''' <remarks>If ToolTip is set, it would be rendered with Visible value field WebControl's tooltip property</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Enter the text to be shown as tooltip when mouse overs the control")> _
    Public Property Tooltip() As String
        Get
            Return _toolTip & ""
        End Get
        Set(ByVal value As String)
            _toolTip = value.Trim & ""
        End Set
    End Property

    ''' <summary>
    ''' Whether multiple records can be selected per selection and all shall be returned
    ''' </summary>
    ''' <remarks>When MultiSelection is set to True, the DataValueField and DataTextField values are appended for each of the
    ''' new value selected. After the selection is completed, comma separated values are returned to the calling page</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set whether multiple selection is allowed")> _
    Private Property MultiSelection() As Boolean
        Get
            Return _multiSelection
        End Get
        Set(ByVal value As Boolean)
            _multiSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Height of the selection window
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set the height of the dialog")> _
    Private Property DialogHeight() As Integer
        Get
            Return _dialogHeight
        End Get
        Set(ByVal value As Integer)
            _dialogHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the selection window
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set the width of the dialog")> _
    Public Property DialogWidth() As Integer
        Get
            Return _dialogWidth
        End Get
        Set(ByVal value As Integer)
            _dialogWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Whether to show the search fields in the selection window
    ''' </summary>
    ''' <remarks>By setting ShowSearchFields to False, the complete data of the linked query would be rendered. When this property is set to True,
    ''' all the columns of the select query are shown when selection window pops up and allows data to be searched using the filters available</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set whether to show search fields")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property ShowSearchFields() As Boolean
        Get
            Return _showSearchBox
        End Get
        Set(ByVal value As Boolean)
            _showSearchBox = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the columns specified by column number comma separated
    ''' </summary>
    ''' <remarks> This property is used when Visible Columns property is not set. When user has to hide specific columns in the grid
    ''' of the selection window, this property comes in use.
    ''' </remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set columns visible to grid")> _
    Public Property HideGridColumns() As String
        Get
            Return _hideColumnsGrid
        End Get
        Set(ByVal value As String)
            _hideColumnsGrid = value
        End Set
    End Property


    ''' <summary>
    ''' Whether to have the grid filled with records when selection window pop-up
    ''' </summary>
    ''' <remarks>When FillRecordsInitially is set to false, the selection window pops up without any records. The user manually has to key in
    ''' the query to view the data</remarks>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set whether to load all records when selection window pops up")> _
    Public Property FillRecordsInitially() As Boolean
        Get
            Return _fillRecordsInitially
        End Get
        Set(ByVal value As Boolean)
            _fillRecordsInitially = value
        End Set
    End Property

    ''' <summary>
    ''' Whether to make the font bold for the control
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set font bold status")> _
    Public Property FontBold() As Boolean
        Get
            Return _fontBold
        End Get
        Set(ByVal value As Boolean)
            _fontBold = value
        End Set
    End Property


    ''' <summary>
    ''' Font size of the control
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Set font size")> _
    Public Property FontSize() As FontUnit
        Get
            Return _fontSize
        End Get
        Set(ByVal value As FontUnit)
            _fontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Validation Group for the control
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.Description("Provide the validation group")> _
    Public Property ValidationGroup() As String
        Get
            Return _validationGroup
        End Get
        Set(ByVal value As String)
            _validationGroup = value.Trim()
        End Set
    End Property
    Public Property ShowActionButton() As Boolean
        Get
            Return uxClick.Visible
        End Get
        Set(ByVal value As Boolean)
            _showActionButton = value
            uxClick.Attributes.Add("visible", value.ToString)
            uxClick.Visible = value
        End Set
    End Property
    Public Property [ReadOnly]() As Boolean
        Get
            Return uxValue.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            uxValue.ReadOnly = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return uxValue.Text
        End Get
        Set(ByVal value As String)
            If Not [ReadOnly] Then
                uxValue.Text = value
            End If
        End Set
    End Property
    Public Property LinkToUrl() As String
        Get
            Return _linkToUrl
        End Get
        Set(ByVal value As String)
            _linkToUrl = value
            If value = Nothing Then
                If Not uxLink.Attributes("linktourl") Is Nothing Then
                    uxLink.Attributes.Remove("linktourl")
                End If
            Else
                uxLink.Attributes.Add("linktourl", value)
                SetInitialValues()
            End If
        End Set
    End Property

    Public Property LinkCaption() As String
        Get
            Return _linkCaption
        End Get
        Set(ByVal value As String)
            _linkCaption = value
            uxLink.Text = value
        End Set
    End Property
    Public Property LinkPopupWidth() As Integer
        Get
            Return _linkPopupWidth
        End Get
        Set(ByVal value As Integer)
            _linkPopupWidth = value
        End Set
    End Property
    Public Property LinkPopupHeight() As Integer
        Get
            Return _linkPopupHeight
        End Get
        Set(ByVal value As Integer)
            _linkPopupHeight = value
        End Set
    End Property

    Public Property AutoPostBack() As Boolean
        Get
            Return _autoPostBack
        End Get
        Set(ByVal value As Boolean)
            _autoPostBack = value
        End Set
    End Property

    Public Property AutoPostBackOnClear() As Boolean
        Get
            Return _autoPostBackOnClear
        End Get
        Set(ByVal value As Boolean)
            _autoPostBackOnClear = value

        End Set
    End Property

    ''' <summary>
    ''' Javascript to be fired after selection
    ''' </summary>
    Public Property AfterSelectClientAction() As String
        Get
            Return _afterSelectClientAction
        End Get
        Set(ByVal value As String)
            _afterSelectClientAction = value
            If Not _autoPostBack Then
                'We make changes for NoPostBack value selection
                uxSelect.Attributes.Remove("onclick")

                Me.BuildUrl(False, "")
                uxSelect.Attributes.Add("onclick", _afterSelectClientAction)
                uxSelect.Attributes.Add("afterSelectClientAction", _afterSelectClientAction)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Javascript to be executed after clearing the value
    ''' </summary>
    Public Property AfterClearClientAction() As String
        Get
            Return _afterClearClientAction
        End Get
        Set(ByVal value As String)

            _afterClearClientAction = value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            If Not uxValue.Attributes(_connectionStringValue) Is Nothing Then
                Return uxValue.Attributes(_connectionStringValue).ToString
            End If
            Return Nothing
        End Get
        Set(ByVal value As String)
            _connectionString = value

            If Not value Is Nothing Then
                uxValue.Attributes.Add(_connectionStringValue, value)
            Else
                If Not uxValue.Attributes(_connectionStringValue) Is Nothing Then
                    uxValue.Attributes.Remove(_connectionStringValue)
                End If
            End If

        End Set
    End Property

    Private _dataSource As Object
    Private Property DataSource() As Object
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Property used to store the DataTextField property
    ''' </summary>
    <Browsable(False)> _
    <System.ComponentModel.Description("Property used to store the DataTextField property")> _
    Public ReadOnly Property SelectedItem() As String
        Get
            If String.IsNullOrEmpty(_selectedItem) Then
                Return uxtextField.Text
            Else
                Return _selectedItem
            End If
        End Get
    End Property

    ''' <summary>
    ''' Property used to store the DataValueField property
    ''' </summary>
    <Browsable(False)> _
    <System.ComponentModel.Description("Property used to store the DataValueField property")> _
    Public Property SelectedValue() As String
        Get
            Return uxDataField.Text
        End Get
        Set(ByVal value As String)
            _selectedItem = Nothing
            uxValue.Text = ""
            _selectedValue = value
            uxDataField.Text = value
            uxValue.Attributes.Clear()
            ConnectionString = _connectionString
            uxValue.Attributes.Add("State", uxValue.Enabled.ToString)
            uxValue.Attributes.Add("selectedValue", value)
            uxValue.Attributes.Remove("Type")
            If Not _isActionClicked Then
                uxValue.Attributes.Add("Type", "Forced")
                Dim cancel As Boolean
                Dim message As String = ""
                RaiseEvent Initialize(cancel, message)
                If Not cancel Then
                    RestoreNewValues()
                End If
            Else
                uxValue.Attributes.Add("Type", "Selection")
                uxValue.Attributes.Add("selectedItem", Nothing)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Property used to check whether control contains value.
    ''' </summary>
    <Browsable(False)> _
    <System.ComponentModel.Description("Check whether control contains value")> _
    Public ReadOnly Property HasValue() As Boolean
        Get
            If Not uxValue.Text.Trim = String.Empty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'Unique Values are given to RowReturned, DataFieldsReturned, ExistingValues contains ID
        Me.InitializeMe()
    End Sub
    Private Sub InitializeMe()
        _rowReturned = "rowReturned" & Me.ID
        _dataFieldsReturned = "DataFieldsReturned" & Me.ID
        _existingValues = "existingValues" & Me.ID
        If Not IsPostBack Then
            Session.Remove(_rowReturned)
            Session.Remove(_dataFieldsReturned)
            Session.Remove(_existingValues)
        End If
    End Sub

    ''' <summary>
    ''' Page load initiates the actual Sequence of rendering the control
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim cancel As Boolean
        Dim message As String = ""
        'RaiseEvent will always be fired when Page_Load event is executed.
        'There are some events which are fired from user control having cancel attribute.
        'It gives facility to the user control to decide whether the event will be forwarded to the parent page or not.
        'The Clear method of the control permits the calling page to call the RaiseEvent when the Clear Button is clicked from the page.
        'On inquiring if it is postback,we make a check, if it is postback only then we permit the control to bypass this event in case it is updating from the parent page.
        'In case of the postback session variables are populated from the control itself thus the control does not need to fire this event from Page_Load methods.
        'There are certain cases when it is not postback in which case also this event is not fired.
        'For e.g. in DropDownList when Page_Load is fired, the selected index may be changed. This results into postback event of dropdown that indicates that it is not postback.
        '(from the parent page). Here also the parent page events have to be bypassed.
        If uxSelect.Attributes("source") Is Nothing Then
            RaiseEvent Initialize(cancel, message)
        End If
        'SetInitialValues method is used to obtain the initial values such as setting the tooltip, height, width, column span, etc
        Me.SetInitialValues()
        'The Buildurl method builds the URL of the page Recordselector.aspx based on the query,visiblecolumns,datafields and selectedvalues
        Me.BuildUrl(cancel, message)
        If Not _autoPostBack And uxValue.Enabled Then
            'Makes the control as NoPostBack Value selection.

            'We give the datatextfield value as the actual value of the selected control.
            uxValue.Text = uxtextField.Text
            'The datavaluefield will be stored in an attribute NoPostBackSelectedValue.
            uxValue.Attributes.Add("NoPostBackSelectedValue", uxDataField.Text)

        End If

        'Provides Required Field Validation.

        If RequiredField Then
            Dim cont As Control = Me.FindControl(Me.ID & "ReqExp")
            If cont Is Nothing Then
                Dim reqval As New RequiredFieldValidator
                With reqval
                    .ID = Me.ID & "ReqExp"
                    .ControlToValidate = Me.uxValue.ID
                    .ErrorMessage = Me.ErrorMessage
                    If Not String.IsNullOrEmpty(Me.ValidationGroup) Then
                        .ValidationGroup = _validationGroup
                        uxValue.ValidationGroup = _validationGroup
                    Else
                        uxValue.ValidationGroup = Nothing
                    End If

                    .Display = ValidatorDisplay.None
                    Me.Controls.Add(reqval)
                End With
            End If
        End If

        'RestoreNewValues is fired from Page_Load only when event is not fired from control that is set through postback event.
        If Not cancel And uxSelect.Attributes("source") Is Nothing Then
            RestoreNewValues()
        End If

    End Sub

    Private Sub SetInitialValues()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        'This method sets the initial values such as setting the tooltip, height, width, column span, 
        'etc along with the Modal dialogs look and feel
        'This Method also ensures that the tooltip when set either with dataprovider or by setting
        'tooltip property replaces the Title property set by dataprovider for visiblevalue control
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        uxSelect.Attributes.Add("onmouseover", "this.style.cursor='hand';")
        'to give the select button a hand cursor

        uxSelect.ImageUrl = String.Format("~/app_themes/{0}/images/grid_select.gif", Page.Theme)       'To load the original image when the state is changed to true again

        'In the condition from below,the button click is fired at the client side and the page is postback using client script.
        'When the page is postback then the Request.form will be null.

        If Not _autoPostBackOnClear And Not IsPostBack Then
            uxClear.OnClientClick = "document.getElementById('" & uxValue.ClientID & "').value='';" & _
                "document.getElementById('" & uxDataField.ClientID & "').value='';" & _
                "document.getElementById('" & uxtextField.ClientID & "').value='';" & _
                "document.getElementById('" & uxClear.ClientID & "').style.width='0px';" & _
                "return false;"
        End If
        ' performs the GUI specific settings such as width,height,tooltip etc
        If Not String.IsNullOrEmpty(uxDataField.Text) Then
            uxClear.Width = Unit.Pixel(26)
        End If
        If Not _showTextField Then
            uxValue.Width = Unit.Pixel(0)
        ElseIf Width > 0 Then
            uxValue.Width = Width
        End If

        If _fontBold Then
            uxValue.Font.Bold = True
        Else
            uxValue.Font.Bold = False
        End If
        If Not _fontSize.Unit = Unit.Empty Then
            uxValue.Font.Size = _fontSize
        End If
        If uxValue.Attributes("State") Is Nothing Then
            uxValue.Attributes.Add("State", "True")
        End If
        If _showNewbutton Then
            uxNew.Visible = True
            uxNew.Attributes.Add("onclick", String.Format("{0}{1}{2}{3}{4}", "javascript:openlink('", Request.ApplicationPath, "/", NewButtonUrl, "');"))
            uxNew.Attributes.Add("onmouseover", "this.style.cursor='hand';")
        Else
            uxNew.Visible = False
            uxNew.Attributes.Remove("onclick")
        End If
        uxValue.ReadOnly = _readOnly

        If Not uxLink.Attributes("linktourl") Is Nothing Then
            uxLink.Attributes.Add("onclick", String.Format("javascript:popupwindow('{0}','{1}','{2}');", uxLink.Attributes("linktourl").ToString, _linkPopupWidth.ToString, _linkPopupHeight.ToString))
            uxLink.Attributes.Add("onmouseover", "this.style.cursor='hand';")
            uxLink.Visible = True
        Else
            uxLink.Visible = False
        End If


        If _toolTip.Trim <> String.Empty Then
            uxSelect.ToolTip = _toolTip
        End If

        If Not uxClick.Attributes("visible") Is Nothing Then
            If uxClick.Attributes("visible") = "True" Then
                uxClick.Visible = True
            Else
                uxClick.Visible = False
            End If
        Else
            uxClick.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the actual submit query for the recordselector.aspx
    ''' </summary>
    Private Sub BuildUrl(ByVal cancel As Boolean, ByVal message As String)

        'To decide the value of modal script to be placed on the Onclick attribute of the selectimagebutton
        ' The modal script will be placed with the attribute 'Onclick' if the state is True.
        If uxValue.Attributes("State") = "True" Then
            Dim modscript As String
            'replace quotes with '~' as anywhere in code ~ is not generally used
            modscript = Replace(_selectQuery, "'", "~")
            modscript = Replace(modscript, "+", "`")
            If modscript <> Nothing And Not cancel Then
                Dim strbuild As New System.Text.StringBuilder
                With strbuild
                    .Append(Request.ApplicationPath)
                    .Append("/UserControls/RecordSelector.aspx?")
                    .AppendFormat("query={0}", HttpUtility.UrlEncode(modscript))
                    ' the VisibleColumns parameter will have no value and hence will be null if user has set the ShowSearchFields property of the control to False
                    If Not _visibleColumns Is Nothing Then
                        .AppendFormat("&VisibleColumns={0}", HttpUtility.UrlEncode(_visibleColumns))
                    Else
                        .AppendFormat("&VisibleColumns={0}", "N")
                    End If
                    'The Datafields holds both DataValueField and DataTextField values separated by a pipe.
                    .AppendFormat("&Datafields={0}", HttpUtility.UrlEncode(_dataValueField))
                    .Append("|")
                    .Append(HttpUtility.UrlEncode(_dataTextField))
                    .AppendFormat("&RowReturned={0}", _rowReturned)
                    .AppendFormat("&SessionDatafields={0}", _dataFieldsReturned)
                    .AppendFormat("&MultiSelection={0}", _multiSelection)
                    .AppendFormat("&DialogHeight={0}", _dialogHeight)
                    .AppendFormat("&DialogWidth={0}", _dialogWidth)
                    .AppendFormat("&ShowSearchBox={0}", _showSearchBox)
                    If Not _hideColumnsGrid Is Nothing Then
                        .AppendFormat("&HideColumnsGrid={0}", _hideColumnsGrid)
                    Else
                        .AppendFormat("&HideColumnsGrid={0}", "N")
                    End If
                    .AppendFormat("&fillRecordsInitially={0}", _fillRecordsInitially)
                    .AppendFormat("&autoPostBack={0}", _autoPostBack)

                    If Not uxValue.Attributes(_connectionStringValue) Is Nothing Then
                        .AppendFormat("&connectionString={0}", uxValue.Attributes(_connectionStringValue))
                    End If

                End With
                If Not AutoPostBack Then
                    uxSelect.Attributes.Add("onclick", "var strReturn = new Array(2); strReturn=window.showModalDialog('" & strbuild.ToString & "',null,'status:no;dialogWidth:" & _dialogWidth.ToString & "px;dialogHeight:" & _dialogHeight.ToString & "px;dialogHide:true;help:no;scroll:no');" _
                       & "if (strReturn[0] != null) document.getElementById('" & uxValue.ClientID & "').value=strReturn[0]; document.getElementById('" & uxtextField.ClientID & "').value=strReturn[0]; document.getElementById('" & uxClear.ClientID & "').style.width='26px';document.getElementById('" & uxDataField.ClientID & "').value=strReturn[1];return false;")
                Else
                    uxSelect.Attributes.Add("onclick", String.Format(_scriptOpenModalDialog, strbuild.ToString, uxSelect.ID, _dialogHeight.ToString, _dialogWidth.ToString))
                End If
            ElseIf cancel Then
                uxSelect.Attributes.Remove("onclick")
                uxSelect.Attributes.Add("onclick", String.Format(_scriptAlert, message))
            End If
        ElseIf uxSelect.Attributes.Count > 0 Then
            uxSelect.Attributes.Remove("onclick")
            uxSelect.ImageUrl = String.Format("~/app_themes/{0}/images/Grid_SelectDisabled.gif", Page.Theme)
            uxClick.ImageUrl = String.Format("~/app_themes/{0}/images/RecordSelector_ClickDisabled.png", Page.Theme)
            uxValue.Enabled = False
            uxClear.Enabled = False
            uxClear.ImageUrl = String.Format("~/app_themes/{0}/images/Grid_RefreshDisabled.gif", Page.Theme)
        End If
    End Sub

    Private Sub RestoreNewValues()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        'RestoreNewValues method is used to find whether the control has got any values selected from the modal dialog.
        'If the values selected earlier are filled in Them Rowreturned session and Datafieldsreturned sessions then,
        'they are unpacked and filled in Hashtable, textfield value and datafield value and datafield 
        'attribute of control
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim pairs() As String

        Dim ctr As Integer
        ' Checks for session 'rowReturned' value returned from recordselector.aspx and when found, unpacks it to resolve all values returned from selection
        If Session(_rowReturned) <> Nothing Then
            pairs = Split(Session(_rowReturned), "|")
            _valuesreturned = New Hashtable
            For ctr = 0 To UBound(pairs)
                _valuesreturned.Add(Split(pairs(ctr), "~")(0).ToLower, Split(pairs(ctr), "~")(1))
            Next
            'The textfields value are collected from the session 'DataFieldsReturned'
            uxValue.Text = Split(Session(_dataFieldsReturned), "|")(1)

            'Creates a Selecteditem property

            _selectedItem = uxValue.Text

            'The datafieldvalues are collected from the session 'DataFieldsReturned'
            _selectedValue = Split(Session(_dataFieldsReturned), "|")(0)
            uxDataField.Text = _selectedValue

            'Stores these values in the controls attributes so that they are stored between postbacks

            uxValue.Attributes.Add("selectedValue", _selectedValue)
            uxValue.Attributes.Add("selectedItem", _selectedItem)

            uxValue.Attributes.Remove("Type")
            uxValue.Attributes.Add("Type", "Selection")
            uxValue.Attributes.Add("Mode", String.Empty)

            'removes the old selection
            Session.Remove(_existingValues)
            Session.Remove(_rowReturned)
            Session.Remove(_dataFieldsReturned)
            'raises the values returned from the old selection
            RaiseEvent ValuesReturned(_valuesreturned)

            'Displays clear button when selection is made
            uxClear.Width = Unit.Pixel(26)
            'Makes New Button visible depending upon the value of ShowNewButton property specified
            uxNew.Visible = _showNewbutton


            'Makes the textfield readonly
            uxValue.ReadOnly = True

        Else
            If uxValue.Attributes("Type") = "Selection" Then
                _selectedValue = uxValue.Attributes("selectedValue")
                _selectedItem = uxValue.Attributes("selectedItem")
                uxClear.Visible = True
                If uxValue.Attributes("Mode") = "Forced" Then
                    uxNew.Visible = False
                Else
                    uxNew.Visible = _showNewbutton
                End If
                uxValue.ReadOnly = True
            ElseIf uxValue.Attributes("Type") = "Forced" Then
                _selectedValue = uxValue.Attributes("selectedValue")
                _valuesreturned.Clear()
                Me.RetrieveDataTextFieldValue()
                If String.IsNullOrEmpty(_selectedItem) Then
                    uxDataField.Text = ""
                End If
                Session.Remove(_rowReturned)
                Session.Remove(_dataFieldsReturned)
                uxValue.Attributes.Add("selectedValue", _selectedValue)
                uxValue.Attributes.Add("selectedItem", _selectedItem)
                uxValue.Attributes.Remove("Type")
                uxValue.Attributes.Add("Type", "Selection")
                uxValue.Attributes.Add("Mode", "Forced")
                RaiseEvent ValuesReturned(_valuesreturned)
                uxClear.Width = Unit.Pixel(26)
                uxNew.Visible = False
                uxValue.ReadOnly = True
            End If
        End If
    End Sub
    Private Sub RetrieveDataTextFieldValue()
        Dim db As Database
        If Not String.IsNullOrEmpty(Me._connectionString) Then
            db = New Database(Me._connectionString)
        Else
            db = New Database(ConfigManager.ConnectionStringName)
        End If
        Dim sb As New StringBuilder

        Dim ds As DataSet
        Try
            If Not Me.DataTextField.Trim = String.Empty And Not Me.DataValueField.Trim = String.Empty Then
                'Reading the first record to obtain the data value type.
                ds = db.ExecuteDataSet(CommandType.Text, _globalFunctions.CheckQuery(_selectQuery, _connectionString))
                For Each dc As DataColumn In ds.Tables(0).Columns
                    If Me.DataValueField.Trim.ToLower = dc.ColumnName.ToLower Then
                        'Creating simple filter query based on the type of datadatavalue field
                        Select Case dc.DataType.Name.ToLower
                            Case "decimal", "int32", "int64", "int16", "byte"
                                Dim numericValue As Decimal
                                If Decimal.TryParse(_selectedValue, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, numericValue) Then
                                    sb.Append("a.[" & dc.ColumnName & "] = " & numericValue.ToString(Globalization.CultureInfo.InvariantCulture))
                                End If
                            Case "string", "guid"
                                sb.Append("a.[" & dc.ColumnName & "] = '" & Replace(_selectedValue, "'", "''") & "'")
                        End Select
                        Exit For
                    End If
                Next
                'A value that builds no filter finds no row
                If sb.Length = 0 Then sb.Append("1 = 0")
                'Executing new query with the generated filter field to obtain the data textfield display value
                ds = db.ExecuteDataSet(CommandType.Text, _globalFunctions.ReturnValidQuery(_selectQuery, "", sb.ToString, _connectionString))
                If ds.Tables(0).Rows.Count = 1 Then
                    For Each dc As DataColumn In ds.Tables(0).Columns
                        If Me.DataTextField.Trim.ToLower = dc.ColumnName.ToLower Then
                            If Not IsDBNull(ds.Tables(0).Rows(0)(dc.ColumnName)) Then
                                _selectedItem = CStr(ds.Tables(0).Rows(0)(dc.ColumnName))
                                uxValue.Text = _selectedItem
                                uxtextField.Text = _selectedItem
                            Else
                                _selectedItem = ""
                                uxValue.Text = ""
                                uxtextField.Text = ""
                            End If
                        End If
                        _valuesreturned.Add(dc.ColumnName.ToLower, ds.Tables(0).Rows(0)(dc.ColumnName))
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            db = Nothing
            sb = Nothing
            ds = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' This method resets the control and its datamember values
    ''' </summary>
    ''' <remarks>This method would be useful if at any point of time user wants to reset the control without the user 
    ''' clicking on the 'Clear' button. This method would work on the control only when the page is in postback state</remarks>
    Public Sub Clear()
        If Me.IsPostBack Then
            'To reset the values of all the controls on the static condition. 
            If Not Session(_existingValues) Is Nothing Then
                Session.Remove(_existingValues)
                Session.Remove(_rowReturned)
                Session.Remove(_dataFieldsReturned)
            End If
            With uxValue
                .Text = ""
                .Enabled = True
                .Attributes.Clear()
                .Attributes.Add("State", "True")
                .ReadOnly = _readOnly
            End With
            ConnectionString = _connectionString
            With uxClear
                .Enabled = True
                .Width = Unit.Pixel(0)
                .ImageUrl = String.Format("~/app_themes/{0}/images/Grid_Refresh.gif", Page.Theme)
            End With
            With uxLink
                .Attributes.Clear()
                .Visible = False
            End With
            _selectedItem = Nothing
            _selectedValue = Nothing
            uxtextField.Text = ""
            uxDataField.Text = ""
            uxSelect.ImageUrl = String.Format("~/app_themes/{0}/images/grid_select.gif", Page.Theme)      'Image URL is set to absolute path so applications that are not 
            'root are not affected. 
            uxClick.ImageUrl = String.Format("~/app_themes/{0}/images/RecordSelector_Click.png", Page.Theme)
            uxClick.Enabled = True
            RaiseEvent ValueCleared()
            Dim cancel As Boolean

            Dim message As String = ""
            RaiseEvent Initialize(cancel, message)
            Me.BuildUrl(cancel, message)
            If Me.ShowNewButton Then
                uxNew.Visible = True
            Else
                uxNew.Visible = False
            End If
        End If
    End Sub

    Protected Sub uxClick_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles uxClick.Click
        _isActionClicked = True
        RaiseEvent ActionClick()
        _isActionClicked = False
        If Not String.IsNullOrEmpty(_selectedValue) Or Not String.IsNullOrEmpty(uxValue.Text) Then
            uxClear.Visible = True
        End If
    End Sub
    Protected Sub uxClear_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles uxClear.Click
        Me.Clear()
    End Sub

End Class
