' Serves the list page for client contact records. The outer page creates a nested page object on
' each load, runs its Page_Init and Page_Main, and disposes it on unload. Page_Init checks login
' and list permission and redirects to login.aspx when either fails. It then reads the export type
' and sets up the row and export option collections. Page_Main reads query-string settings for
' page size, sort order and reset commands, stores them in the table object, and leaves a combined
' filter in the session. Rows are then loaded through LoadRecordset or LoadRow, copied into field
' values by LoadRowValues, and turned into display text and links by RenderRow and
' RenderListOptions.
Imports System.Collections.Specialized
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Hosting page for the list view; it owns one cClientContact_list instance per request and
''' forwards the page lifecycle to it.
''' </summary>
Public Class ClientContactlist
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload; it is Nothing until Page_Load runs, which
    ''' is why Page_Unload checks it.
    ''' </summary>
    Public ClientContact_list As cClientContact_list

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Page init
        Me.ClientContact_list = New cClientContact_list(Me)
        ' CurrentPage is assigned before Page_Init so that code reading CurrentPage during
        ' initialisation already finds this page object.
        CurrentPage = Me.ClientContact_list
        Me.ClientContact_list.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main runs after Page_Init; if Page_Init redirected to the login page,
        ' Response.Redirect ends the request and Page_Main is not reached.
        Me.ClientContact_list.Page_Main()

    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.ClientContact_list Is Nothing Then
            ' Dispose calls Page_Terminate with an empty URL, so unloading releases the connection
            ' and table objects without redirecting.
            Me.ClientContact_list.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cClientContact_list
        Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage
        Implements IDisposable

#Region "Declarations"

        Private RsWrk As ArrayList

        ''' <summary>
        ''' drWrk and the string fields sSqlWrk, sWhereWrk and sFilterWrk are scratch state shared
        ''' by the four lookups in RenderRow; each lookup overwrites them, so their values mean
        ''' nothing outside a single lookup.
        ''' </summary>
        Private drWrk As Data.Common.DbDataReader

        Private sSqlWrk As String

        Private sWhereWrk As String

        Private sFilterWrk As String

        Private arwrk() As String

        Private alwrk As ArrayList

        Private odwrk As OrderedDictionary

        Private armultiwrk() As String

#Region "Page Variables"

        ''' <summary>
        ''' The URL fields start empty. The constructor fills the export, add and grid URLs, and
        ''' RenderRow refreshes ViewUrl, EditUrl, CopyUrl, DeleteUrl and their inline forms on each
        ''' call before RenderListOptions uses them.
        ''' </summary>
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        'Properties for Paging
        Public DisplayRecs As Integer
        ''' <summary>
        ''' StartRec is one-based, and SetUpStartRec keeps it on a page boundary so that StartRec -
        ''' 1 is a multiple of DisplayRecs. A DisplayRecs of -1 means all records, and 0 makes
        ''' SetUpStartRec return without changes.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        ''' <summary>
        ''' TotalRecs stays at -1 until LoadRecordset counts rows. It remains -1 if the count query
        ''' fails and the list query returns no rows.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer

        ''' <summary>
        ''' Page_Main clears both filters on every request; DbDetailFilter is then added to the
        ''' session filter.
        ''' </summary>
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean

        ''' <summary>
        ''' ListOptions holds the per-row view, edit and delete links; ExportOptions holds the
        ''' export links, rendered as span elements separated by two non-breaking spaces.
        ''' </summary>
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public x__Priv As Integer

        ' Load result set
        Public Recordset As Data.SqlClient.SqlDataReader
        ''' <summary>
        ''' Set by LoadOldRecord from a temporary reader, and set to Nothing when no key is held in
        ''' the session.
        ''' </summary>
        Public OldRecordset As Data.SqlClient.SqlDataReader
        Public Pager As Object
#End Region

        ' Message
        Public Property Message() As String
            Get
                ' The getter returns the raw session value, which can be Nothing before any
                ' message is set; ShowMessage reads it through this property.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(value As String)
                ' The setter does not simply overwrite the stored text. It passes the stored text
                ' and the new value to ew_AddMessage and then stores whatever msg holds, so the
                ' session message is what that helper leaves in msg.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(value As String)
                ' Same merge-and-store pattern as Message, kept under its own session key so that
                ' failure text is written in its own paragraph.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(value As String)
                ' Success text follows the same pattern under a separate key and is shown between
                ' the plain and failure messages.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()

            ' Message
            Dim sMessage As String = Message
            ' Message_Showing receives the text by reference, so the hook can rewrite or blank it
            ' before the empty check. The second argument names which of the three kinds is being
            ' shown, with an empty string for the plain message.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' Clearing the key after writing makes each message appear once; a message stored
                ' in the session stays there until a ShowMessage call displays it.
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' Assigning to the property name inside its own getter uses it as the return
                ' variable. The result is the current page plus "?", followed by "t=" TableVar "&"
                ' when tokens are on, so callers can append name=value directly. For example,
                ' ExportPrintUrl becomes the page, "?", the optional token, then "export=print".
                PageUrl = ew_CurrentPage() & "?"
                If ClientContact.UseTokenInUrl Then PageUrl &= "t=" & ClientContact.TableVar & "&" ' Add page token
                Return PageUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' Page_DataRendering receives the header by reference and may set or change it; an
            ' empty result writes nothing.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' The footer passes through Page_DataRendered in the same way before the empty check.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With tokens on, a request counts as one for this page only if the posted or
            ' query-string t matches TableVar. A non-empty query-string t overrides the form
            ' result, and when neither is present the answer is False. Without tokens, every
            ' request passes.
            If ClientContact.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (ClientContact.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (ClientContact.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

#End Region

        Public Shadows ReadOnly Property AspNetPage() As ClientContactlist
            Get
                ' Shadows the base property to return the parent page with its concrete type;
                ' DirectCast throws if m_ParentPage is not a ClientContactlist.
                Return DirectCast(m_ParentPage, ClientContactlist)
            End Get
        End Property

        ' Table object (ClientContact)
        Public Shadows Property ClientContact() As cClientContact
            Get
                ' Both table properties read and write the parent page's fields, so the table
                ' objects are shared with the parent rather than held by this page object.
                Return ParentPage.ClientContact
            End Get
            Set(value As cClientContact)
                ParentPage.ClientContact = value
            End Set
        End Property

        ' Table object (Users)
        Public Shadows Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(value As cUsers)
                ParentPage.Users = value
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' m_ParentPage is set first because the ClientContact and Users properties go through
            ' ParentPage. ClientContact must also exist before PageUrl is used for the export and
            ' inline URLs below. Language, the table objects and Conn are created only when not
            ' already present.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "ClientContact_list"
            m_PageObjTypeName = "cClientContact_list"

            ' Language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Table object (ClientContact)
            If ClientContact Is Nothing Then ClientContact = New cClientContact(Me)

            ' Table object (Users)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name (for backward compatibility)
            m_TableName = "ClientContact"

            ' Initialize table object
            m_Table = ClientContact

            ' Initialize table object
            CurrentTable = ClientContact

            ' Export options
            ExportPrintUrl = PageUrl & "export=print"
            ' The export URLs differ only in their export value; Page_Init reads that value back
            ' from the query string into ClientContact.Export.
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Ajax / Modal
            AddUrl = "ClientContactadd.aspx"
            ' The inline and grid URLs reuse this page with an "a" action parameter, while add,
            ' delete and update go to separate pages.
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"

            ' Multi column button url
            MultiDeleteUrl = "ClientContactdelete.aspx"
            MultiUpdateUrl = "ClientContactupdate.aspx"

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()

            ' List options
            ListOptions = New cListOptions

            ' Export options
            ExportOptions = New cListOptions
            ' Export links are rendered in span tags; SetupExportOptions adds the items later,
            ' when Page_Init runs.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"

        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            ' Security
            Security = New AspNetMaker9_Travel_System_Centralized.cAdvancedSecurity(Me)
            ' AutoLogin is tried only when the user is not yet logged in. If that still fails, the
            ' last URL is saved and Page_Terminate redirects to login.aspx, which ends the request
            ' through Response.Redirect.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' User level permissions for the table name are loaded between the two hook calls. The
            ' login check is repeated afterwards, and CanList must also hold, or the request is
            ' redirected to the login page.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx") ' Redirect to login.aspx
            End If
            ' User ID loading comes after the permission checks. The loading call runs only for a
            ' logged-in user, while the two hooks run either way.
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Export
            If ew_Get("export") <> "" Then
                ' A query-string export value takes precedence over a posted exporttype; only when
                ' neither is given is the current URL kept as the export return URL.
                ClientContact.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                ClientContact.Export = ew_Post("exporttype")
            Else
                ClientContact.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = ClientContact.Export ' Get export parameter, used in header
            gsExportFile = ClientContact.TableVar ' Get export file, used in header

            ' Get grid add count
            Dim iGridAddCnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Only a positive gridaddcnt changes the grid add row count; zero or a negative value
            ' leaves the table object's count as it is.
            If iGridAddCnt > 0 Then
                ClientContact.GridAddRowCount = iGridAddCnt
            End If

            ' Setup list and export options
            SetupListOptions()
            ' Options are set up before the Page_Loading and Page_Load hooks run, so those hooks
            ' can adjust the option collections.
            SetupExportOptions()

            ' Call Page Loading event
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        ' Page_Dispose
        Public Sub Dispose() Implements IDisposable.Dispose

            ' Page Unload event
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sUrl As String = url
            ' Page_Redirecting gets the URL by reference and can change or empty it; the redirect
            ' below uses the possibly changed value.
            Page_Redirecting(sUrl)

            ' Close connection
            Conn.Dispose()
            ' The connection and both table objects are disposed before any redirect, on every
            ' termination path including a plain Dispose.
            ClientContact.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sUrl) Then
                ' Clearing the buffered response first discards anything already written before
                ' the redirect is sent.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sUrl)
            End If
        End Sub

        '
        ' Page main
        '
        Sub Page_Main()
            ' These defaults apply on each request; DisplayRecs is overwritten below, either from
            ' the session value or back to 20.
            DisplayRecs = 20 ' Load default
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String = ""
            Dim sSrchBasic As String = ""
            Dim sSrchAdvanced As String = ""

            ' Master/Detail
            DbMasterFilter = ""
            DbDetailFilter = ""
            ' Only a request that passes IsPageRequest may change the page size, sort or reset
            ' state; other requests reuse the values already stored.
            If IsPageRequest() Then ' Validate request

                ' Set up records per page
                SetUpDisplayRecs()

                ' Reset Command
                ResetCmd()

                ' Hide all options
                If ew_NotEmpty(ClientContact.Export) OrElse ClientContact.CurrentAction = "gridadd" OrElse ClientContact.CurrentAction = "gridedit" Then
                    ' Row and export links are hidden while exporting or in grid add or grid edit
                    ' mode.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up Sorting Order
                SetUpSortOrder()
            End If

            ' Restore display records
            If ClientContact.RecordsPerPage = -1 OrElse ClientContact.RecordsPerPage > 0 Then ' Restore from Session
                ' A stored -1 (all records) or a positive count is kept; any other stored value,
                ' such as 0, falls back to 20.
                DisplayRecs = ClientContact.RecordsPerPage
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build filter
            sFilter = ""
            If Not Security.CanList Then
                ' Without list permission, the filter (0=1) matches no rows.
                sFilter = "(0=1)" ' Filter all records
            End If
            ' DbDetailFilter and SearchWhere are added to sFilter through ew_AddFilter, after the
            ' permission filter.
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Set up filter in session
            ClientContact.SessionWhere = sFilter
            ' The combined filter goes to the session while CurrentFilter is cleared. Page_Main
            ' only prepares state and does not itself load or render rows.
            ClientContact.CurrentFilter = ""

        End Sub

        '
        ' Set up number of records displayed per page
        '
        Sub SetUpDisplayRecs()
            ' Runs only when RecPerPage is present. For example, "50" gives 50, "all" gives -1 and
            ' "abc" gives 20.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If
                ' RecordsPerPage is the value Page_Main later restores DisplayRecs from.
                ClientContact.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position (reset command)
                StartRec = 1
                ' Changing the page size returns to record 1, because the old start may not fall
                ' on a boundary of the new page size.
                ClientContact.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up sort parameters
        '
        Sub SetUpSortOrder()

            ' Check for order
            If ew_Get("order") <> "" Then
                ' The order and ordertype values are stored first. Each sortable field listed
                ' below then has its sort state updated through UpdateSort, and the start position
                ' goes back to the first record.
                ClientContact.CurrentOrder = ew_Get("order")
                ClientContact.CurrentOrderType = ew_Get("ordertype")
                ClientContact.UpdateSort(ClientContact.CompanyID) ' CompanyID
                ClientContact.UpdateSort(ClientContact.RegisteredFromApplicationID) ' RegisteredFromApplicationID
                ClientContact.UpdateSort(ClientContact.ClientID) ' ClientID
                ClientContact.UpdateSort(ClientContact.ClientContactTypeID) ' ClientContactTypeID
                ClientContact.UpdateSort(ClientContact.Contact) ' Contact
                ClientContact.UpdateSort(ClientContact.IsActive) ' IsActive
                ClientContact.UpdateSort(ClientContact.Sort) ' Sort
                ClientContact.UpdateSort(ClientContact.CreateDate) ' CreateDate
                ClientContact.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Load sort order parameters
        '
        Sub LoadSortOrder()
            ' The session ORDER BY wins. Only when it is empty is the table's default SqlOrderBy
            ' used and copied into the session, so later requests keep it until resetsort clears
            ' it.
            Dim sOrderBy As String = ClientContact.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" Then
                If ClientContact.SqlOrderBy <> "" Then
                    sOrderBy = ClientContact.SqlOrderBy
                    ClientContact.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        '
        ' Reset command
        ' - cmd=resetsort (Reset sort parameters)
        '
        Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then
                ' Any non-empty cmd resets the start position; only resetsort also clears the
                ' session ORDER BY and each listed field's sort marker.
                Dim sCmd As String = ew_Get("cmd")

                ' Reset sort parameters
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    ClientContact.SessionOrderBy = sOrderBy
                    ClientContact.CompanyID.Sort = "" ' CompanyID
                    ClientContact.RegisteredFromApplicationID.Sort = "" ' RegisteredFromApplicationID
                    ClientContact.ClientID.Sort = "" ' ClientID
                    ClientContact.ClientContactTypeID.Sort = "" ' ClientContactTypeID
                    ClientContact.Contact.Sort = "" ' Contact
                    ClientContact.IsActive.Sort = "" ' IsActive
                    ClientContact.Sort.Sort = "" ' Sort
                    ClientContact.CreateDate.Sort = "" ' CreateDate
                End If

                ' Reset start position
                StartRec = 1
                ClientContact.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up list options
        '
        Sub SetupListOptions()
            ' Each option is placed on the right of the row and shown only if the user holds the
            ' matching permission; the ListOptions_Load hook can then change them.
            Dim item As cListOption

            ' Add "view"
            item = ListOptions.Add("view")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanView
            item.OnLeft = False

            ' Add "edit"
            item = ListOptions.Add("edit")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanEdit
            item.OnLeft = False

            ' Add "delete"
            item = ListOptions.Add("delete")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanDelete
            item.OnLeft = False

            ' Call ListOptions_Load event
            ListOptions_Load()

        End Sub

        '
        ' Render list options
        '
        Sub RenderListOptions()

            ' Set up list options (ext)
            ListOptions.LoadDefault()

            ' "view"
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                ' RenderListOptions must run after RenderRow for the same row, because the link
                ' bodies use the ViewUrl, EditUrl and DeleteUrl that RenderRow sets. The
                ' permission is checked again alongside the option's own Visible flag.
                Dim oListOpt As cListOption
                oListOpt = ListOptions.GetItem("view")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                Dim oListOpt As cListOption
                oListOpt = ListOptions.GetItem("edit")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                Dim oListOpt As cListOption
                oListOpt = ListOptions.GetItem("delete")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' Set up list options (ext)
            RenderListOptionsExt()

            ' Call ListOptions_Rendered event
            ListOptions_Rendered()
        End Sub

        '
        ' Render list options (extend)
        '
        Sub RenderListOptionsExt()

        End Sub

        '
        ' Set up starting record parameters
        '
        Sub SetUpStartRec()
            ' A page size of 0 returns at once, which also keeps the divisions below from dividing
            ' by zero.
            If DisplayRecs = 0 Then Return
            If IsPageRequest() Then ' Validate request
                ' An explicit start record wins over a page number; each is used only when it is
                ' numeric.
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    ClientContact.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then ' Check for PageNo
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' A page number maps to the first record of that page and is clamped to the
                    ' range from 1 to the last page start. For example, with 20 per page and 45
                    ' records, pageno=5 gives 81, which is clamped to ((45-1)\20)*20+1 = 41.
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    ClientContact.StartRecordNumber = StartRec
                End If
            End If
            ' The working value is always read back from the table object, so a start saved on an
            ' earlier request is reused when no start or pageno is given.
            StartRec = ClientContact.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then
                StartRec = 1 ' Reset start record counter
                ClientContact.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Check if valid start record counter
                ' A start past the end moves to the last page start; for example, start 60 with 45
                ' records and 20 per page gives 41.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Reset start record counter
                ClientContact.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' A start inside a page snaps back to that page's first record; for example, start
                ' 25 with 20 per page gives ((25-1)\20)*20+1 = 21.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                ClientContact.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load recordset
        '
        Public Function LoadRecordset() As Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            ClientContact.Recordset_Selecting(ClientContact.CurrentFilter)

            ' Load list page sql
            Dim sSql As String = ClientContact.ListSQL

            ' Load recordset
            TotalRecs = -1
            ' TotalRecs is first taken from the count query; any exception there leaves it at -1,
            ' so the fallback below counts rows instead.
            Try
                Dim sCnt As String = ClientContact.SelectCountSQL
                TotalRecs = CInt(Conn.ExecuteScalar(sCnt))
            Catch
                TotalRecs = -1
            End Try
            Dim dr As Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            ' The fallback reads through the whole list once to count rows. It then closes that
            ' reader and opens a new one, since a data reader only moves forward and the returned
            ' reader must start at the first row.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                Do While dr.Read()
                    TotalRecs += 1
                Loop
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            ClientContact.Recordset_Selected(dr)
            ' The open reader is returned to the caller, after the Recordset_Selected hook has
            ' seen it; this method does not close it.
            Return dr
        End Function

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim rs As Data.SqlClient.SqlDataReader = Nothing

            ' Call Row Selecting event
            Dim sFilter As String = ClientContact.KeyFilter
            ' The key filter passes through Row_Selecting by reference, so the hook can alter it.
            ' It then becomes CurrentFilter, so ClientContact.SQL selects by key.
            ClientContact.Row_Selecting(sFilter)

            ' Load SQL based on filter
            ClientContact.CurrentFilter = sFilter
            Dim sSql As String = ClientContact.SQL
            Try
                rs = Conn.GetTempDataReader(sSql)
                ' Only the first matching row is loaded; True means its values were copied into
                ' the field objects.
                If (rs.Read) Then
                    LoadRowValues(rs)
                    Return True
                End If
            Catch
                ' Any exception while reading gives False. The Finally block closes the temporary
                ' reader on every path, including the early returns.
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return False
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves the field values untouched.
            If dr Is Nothing Then Exit Sub
            ' The current row is copied into an ordered dictionary keyed by column name.
            ' Row_Selected can inspect it before each column is stored in DbValue.
            Dim row As OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            ClientContact.Row_Selected(row)
            ClientContact.ClientContactID.DbValue = row("ClientContactID")
            ClientContact.CompanyID.DbValue = row("CompanyID")
            ClientContact.RegisteredFromApplicationID.DbValue = row("RegisteredFromApplicationID")
            ClientContact.ClientID.DbValue = row("ClientID")
            ClientContact.ClientContactTypeID.DbValue = row("ClientContactTypeID")
            ClientContact.Contact.DbValue = row("Contact")
            ' IsActive is normalised to the strings "1" or "0", which is the form RenderRow
            ' compares against.
            ClientContact.IsActive.DbValue = IIf(ew_ConvertToBool(row("IsActive")), "1", "0")
            ClientContact.Sort.DbValue = row("Sort")
            ClientContact.CreateDate.DbValue = row("CreateDate")
        End Sub

        ' Load old record
        Public Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key comes from the session through GetKey; an empty key leaves OldRecordset as
            ' Nothing and returns False.
            If ew_NotEmpty(ClientContact.GetKey("ClientContactID")) Then
                ClientContact.ClientContactID.CurrentValue = ClientContact.GetKey("ClientContactID") ' ClientContactID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                ClientContact.CurrentFilter = ClientContact.KeyFilter
                Dim sSql As String = ClientContact.SQL
                ' The result reflects whether a key was found; field values are loaded only if the
                ' query also returns a row.
                OldRecordset = Conn.GetTempDataReader(sSql)
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset)
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        ' Render row values based on field settings
        Sub RenderRow()

            ' Initialize URLs
            ViewUrl = ClientContact.ViewUrl
            ' RenderRow refreshes the link URLs from the table object on each call, before the
            ' Row_Rendering hook runs.
            EditUrl = ClientContact.EditUrl
            InlineEditUrl = ClientContact.InlineEditUrl
            CopyUrl = ClientContact.CopyUrl
            InlineCopyUrl = ClientContact.InlineCopyUrl
            DeleteUrl = ClientContact.DeleteUrl

            ' Call Row_Rendering event
            ClientContact.Row_Rendering()

            ' Common render codes for all row types
            ' CompanyID
            ' RegisteredFromApplicationID
            ' ClientID
            ' ClientContactTypeID
            ' Contact
            ' IsActive
            ' Sort
            ' CreateDate

            If ClientContact.RowType = 1 Then ' View row
                ' CompanyID
                If ew_NotEmpty(ClientContact.CompanyID.CurrentValue) Then
                    ' Each foreign key is shown through a lookup. The key value, passed through
                    ' ew_AdjustSql, goes into a WHERE clause, giving SELECT [Name_Unused] FROM
                    ' [dbo].[Company] WHERE ([CompanyID] = x). The lookup column of the first row
                    ' read becomes ViewValue.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(ClientContact.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        ClientContact.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        ' When the lookup finds no row, the raw key value is displayed instead;
                        ' the temporary reader is closed after either branch.
                        ClientContact.CompanyID.ViewValue = ClientContact.CompanyID.CurrentValue ' Display original value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty key is shown as DBNull, without running a lookup.
                    ClientContact.CompanyID.ViewValue = System.DBNull.Value
                End If
                ClientContact.CompanyID.ViewCustomAttributes = ""

                ' RegisteredFromApplicationID
                If ew_NotEmpty(ClientContact.RegisteredFromApplicationID.CurrentValue) Then
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(ClientContact.RegisteredFromApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        ClientContact.RegisteredFromApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        ClientContact.RegisteredFromApplicationID.ViewValue = ClientContact.RegisteredFromApplicationID.CurrentValue ' Display original value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientContact.RegisteredFromApplicationID.ViewValue = System.DBNull.Value
                End If
                ClientContact.RegisteredFromApplicationID.ViewCustomAttributes = ""

                ' ClientID
                If ew_NotEmpty(ClientContact.ClientID.CurrentValue) Then
                    sFilterWrk = "[ClientID] = " & ew_AdjustSql(ClientContact.ClientID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ClientName] FROM [dbo].[Client]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    ' The client and contact type lookups add an ORDER BY on the name column; only
                    ' the first row is read in either case.
                    sSqlWrk &= " ORDER BY [ClientName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        ClientContact.ClientID.ViewValue = drWrk("ClientName")
                    Else
                        ClientContact.ClientID.ViewValue = ClientContact.ClientID.CurrentValue ' Display original value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientContact.ClientID.ViewValue = System.DBNull.Value
                End If
                ClientContact.ClientID.ViewCustomAttributes = ""

                ' ClientContactTypeID
                If ew_NotEmpty(ClientContact.ClientContactTypeID.CurrentValue) Then
                    sFilterWrk = "[ClientContactTypeID] = " & ew_AdjustSql(ClientContact.ClientContactTypeID.CurrentValue) & ""
                    sSqlWrk = "SELECT [TypeName] FROM [dbo].[ClientContactType]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [TypeName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        ClientContact.ClientContactTypeID.ViewValue = drWrk("TypeName")
                    Else
                        ClientContact.ClientContactTypeID.ViewValue = ClientContact.ClientContactTypeID.CurrentValue ' Display original value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientContact.ClientContactTypeID.ViewValue = System.DBNull.Value
                End If
                ClientContact.ClientContactTypeID.ViewCustomAttributes = ""

                ' Contact
                ClientContact.Contact.ViewValue = ClientContact.Contact.CurrentValue
                ClientContact.Contact.ViewCustomAttributes = ""

                ' IsActive
                If Convert.ToString(ClientContact.IsActive.CurrentValue) = "1" Then
                    ' The field's tag captions supply the labels: caption 1 for the "1" state and
                    ' caption 2 for any other value, with Y and N used when a caption is empty.
                    ClientContact.IsActive.ViewValue = IIf(ClientContact.IsActive.FldTagCaption(1) <> "", ClientContact.IsActive.FldTagCaption(1), "Y")
                Else
                    ClientContact.IsActive.ViewValue = IIf(ClientContact.IsActive.FldTagCaption(2) <> "", ClientContact.IsActive.FldTagCaption(2), "N")
                End If
                ClientContact.IsActive.ViewCustomAttributes = ""

                ' Sort
                ClientContact.Sort.ViewValue = ClientContact.Sort.CurrentValue
                ClientContact.Sort.ViewCustomAttributes = ""

                ' CreateDate
                ClientContact.CreateDate.ViewValue = ClientContact.CreateDate.CurrentValue
                ' The raw value is copied first and then replaced by its formatted form, using
                ' format code 11 of ew_FormatDateTime.
                ClientContact.CreateDate.ViewValue = ew_FormatDateTime(ClientContact.CreateDate.ViewValue, 11)
                ClientContact.CreateDate.ViewCustomAttributes = ""

                ' CompanyID
                ClientContact.CompanyID.LinkCustomAttributes = ""
                ' Link attributes, href and tooltip are reset to empty for each field on every
                ' view row.
                ClientContact.CompanyID.HrefValue = ""
                ClientContact.CompanyID.TooltipValue = ""

                ' RegisteredFromApplicationID
                ClientContact.RegisteredFromApplicationID.LinkCustomAttributes = ""
                ClientContact.RegisteredFromApplicationID.HrefValue = ""
                ClientContact.RegisteredFromApplicationID.TooltipValue = ""

                ' ClientID
                ClientContact.ClientID.LinkCustomAttributes = ""
                ClientContact.ClientID.HrefValue = ""
                ClientContact.ClientID.TooltipValue = ""

                ' ClientContactTypeID
                ClientContact.ClientContactTypeID.LinkCustomAttributes = ""
                ClientContact.ClientContactTypeID.HrefValue = ""
                ClientContact.ClientContactTypeID.TooltipValue = ""

                ' Contact
                ClientContact.Contact.LinkCustomAttributes = ""
                ClientContact.Contact.HrefValue = ""
                ClientContact.Contact.TooltipValue = ""

                ' IsActive
                ClientContact.IsActive.LinkCustomAttributes = ""
                ClientContact.IsActive.HrefValue = ""
                ClientContact.IsActive.TooltipValue = ""

                ' Sort
                ClientContact.Sort.LinkCustomAttributes = ""
                ClientContact.Sort.HrefValue = ""
                ClientContact.Sort.TooltipValue = ""

                ' CreateDate
                ClientContact.CreateDate.LinkCustomAttributes = ""
                ClientContact.CreateDate.HrefValue = ""
                ClientContact.CreateDate.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If ClientContact.RowType <> 6 Then ' Not aggregate init row
                ' Row_Rendered is called for every other row type, including non-view rows that
                ' skipped the block above.
                ClientContact.Row_Rendered()
            End If
        End Sub

        '
        ' Set up export options
        '
        Sub SetupExportOptions()
            ' Only the printer-friendly link is made visible; the other export links are built but
            ' hidden.
            Dim item As cListOption

            ' Printer friendly
            item = ExportOptions.Add("print")
            item.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            item.Visible = True

            ' Export to Excel
            item = ExportOptions.Add("excel")
            item.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            item.Visible = False

            ' Export to Word
            item = ExportOptions.Add("word")
            item.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            item.Visible = False

            ' Export to Html
            item = ExportOptions.Add("html")
            item.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            item.Visible = False

            ' Export to Xml
            item = ExportOptions.Add("xml")
            item.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            item.Visible = False

            ' Export to Csv
            item = ExportOptions.Add("csv")
            item.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            item.Visible = False

            ' Export to Pdf
            item = ExportOptions.Add("pdf")
            item.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            item.Visible = False

            ' Export to Email
            item = ExportOptions.Add("email")
            ' The email option opens a client-side dialog bound to the form named
            ' fClientContactlist instead of following a URL.
            item.Body = "<a name=""emf_ClientContact"" id=""emf_ClientContact"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_ClientContact',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fClientContactlist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            item.Visible = False

            ' Hide options for export/custom view
            If ew_NotEmpty(ClientContact.Export) OrElse ew_NotEmpty(ClientContact.CurrentAction) Then
                ' An export in progress or any current action hides all export links, a wider
                ' condition than the grid-only check in Page_Main.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Public Sub ExportPDF(html As String)

            ' Remove all temp image files
            ew_DeleteTmpImages()
            ' Temporary images are cleared first; then a notice is written in place of PDF output
            ' and the response is ended.
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        ' Page Load event
        Sub Page_Load()

        End Sub

        ' Page Unload event
        Sub Page_Unload()

        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)

        End Sub

        ' Message Showing event
        Sub Message_Showing(ByRef msg As String, ByVal [type] As String)

        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)

        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)

        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

        ' ListOptions Load event
        Sub ListOptions_Load()

        End Sub

        ' ListOptions Rendered event
        Sub ListOptions_Rendered()

        End Sub

    End Class

End Class
