' Shows one record of the CompanyApplicationServices_Archive table, picked by the ID query
' parameter, as a read-only view page with export links. The outer page's Page_Load builds the
' nested view object. Its Page_Init checks login and view permission and sets up the export mode.
' Page_Main then loads the row through LoadRow and LoadRowValues, and RenderRow turns the stored
' values into display values, using lookup queries to replace foreign-key numbers with names. The
' table objects and the language object are held on ParentPage and are only created when absent.
' The connection and the three tables are disposed in Page_Terminate, which runs either on a
' redirect or through Dispose from Page_Unload.
Imports System.Data.SqlClient

Partial Public Class CompanyApplicationServices_Archiveview
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Per-request page object. It is created in Page_Load and disposed in Page_Unload, and it
    ''' stays Nothing if Page_Load never got as far as constructing it.
    ''' </summary>
    Public CompanyApplicationServices_Archive_view As cCompanyApplicationServices_Archive_view

    ''' <summary>
    ''' Casts Context.Profile with CType, so reading this throws InvalidCastException when the
    ''' configured profile is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    '
    ' Page Load event
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        ' The view object is built first and published as CurrentPage before Page_Init runs, so
        ' everything after this line works against this one instance.
        CompanyApplicationServices_Archive_view = New cCompanyApplicationServices_Archive_view(Me)
        CurrentPage = CompanyApplicationServices_Archive_view
        CompanyApplicationServices_Archive_view.Page_Init()
        ' Output is buffered, so Page_Terminate can still call Response.Clear and redirect after
        ' page content has been written.
        Response.Buffer = True

        ' Set up header / footer
        ew_Header(False)

        ' Call Page Main
        CompanyApplicationServices_Archive_view.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As EventArgs)
        ' Guards the case where Page_Load stopped before assigning the field; otherwise Dispose
        ' runs Page_Terminate("") to release the connection and the table objects.
        If CompanyApplicationServices_Archive_view IsNot Nothing Then
            CompanyApplicationServices_Archive_view.Dispose()
        End If
    End Sub

    '
    ' Class for Page
    '
    Public Class cCompanyApplicationServices_Archive_view
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Private class variables
        Private RsWrk As ArrayList
        ''' <summary>
        ''' Scratch state for the lookups in RenderRow. Each lookup overwrites sFilterWrk,
        ''' sWhereWrk, sSqlWrk and drWrk, so after rendering they hold only the values of the last
        ''' lookup that ran.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String

        ' Export URLs
        Public AddUrl As String = ""
        ''' <summary>
        ''' The action URLs in this group are copied from the table object in RenderRow, while the
        ''' export URLs below are built in the constructor from PageUrl plus the record key.
        ''' </summary>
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

        ' Inline URLs
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""

        ' Message
        Public Property Message() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(v As String)
                ' The setter does not store v directly. It reads the current session text, passes
                ' it with v to ew_AddMessage, and writes back whatever ew_AddMessage leaves in sv,
                ' so each call builds on the message already stored.
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Message") = sv
            End Set
        End Property

        ' Failure Message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(v As String)
                ' Same read, add and store pattern as Message, but under the failure-message
                ' session key.
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sv
            End Set
        End Property

        ' Success Message
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(v As String)
                ' Same read, add and store pattern as Message, but under the success-message
                ' session key.
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sv
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' The three kinds are written in a fixed order: plain, success, failure. Each text
            ' first passes through Message_Showing, which gets it ByRef and may change or blank
            ' it. A session key is cleared only when its text was written, so each message appears
            ' once.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so callers can append "key=value"
                ' directly. With the token on, it becomes the current page plus "?t=" plus
                ' TableVar plus "&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If CompanyApplicationServices_Archive.UseTokenInUrl Then sUrl = sUrl & "t=" & CompanyApplicationServices_Archive.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' The header passes through the Page_DataRendering hook by reference, and nothing is
            ' written when the result is empty.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Mirrors ShowPageHeader, with the footer passed through Page_DataRendered.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' Without URL tokens, every request counts as meant for this page. With tokens, the
            ' request must name this table's TableVar in "t".
            If Not CompanyApplicationServices_Archive.UseTokenInUrl Then
                Return True
            End If
            Dim bPageRequest As Boolean = False
            If ObjForm IsNot Nothing Then
                ' A posted form "t" is checked first.
                bPageRequest = (CompanyApplicationServices_Archive.TableVar = ObjForm.GetValue("t"))
            End If
            ' A non-empty query-string "t" overrides the form result. If neither is present, the
            ' request is rejected.
            If ew_Get("t") <> "" Then
                bPageRequest = (CompanyApplicationServices_Archive.TableVar = ew_Get("t"))
            End If
            Return bPageRequest
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As CompanyApplicationServices_Archiveview
            Get
                ' m_ParentPage is stored by the constructor as the outer ASP.NET page, so this
                ' cast reaches its members.
                Return CType(m_ParentPage, CompanyApplicationServices_Archiveview)
            End Get
        End Property

        ' Table object (CompanyApplicationServices_Archive)
        Public Property CompanyApplicationServices_Archive() As cCompanyApplicationServices_Archive
            Get
                ' These table properties read and write fields on ParentPage, so every object
                ' sharing that parent sees the same table instances.
                Return ParentPage.CompanyApplicationServices_Archive
            End Get
            Set(value As cCompanyApplicationServices_Archive)
                ParentPage.CompanyApplicationServices_Archive = value
            End Set
        End Property

        ' Table object (CompanyApplicationServices)
        Public Property CompanyApplicationServices() As cCompanyApplicationServices
            Get
                Return ParentPage.CompanyApplicationServices
            End Get
            Set(value As cCompanyApplicationServices)
                ParentPage.CompanyApplicationServices = value
            End Set
        End Property

        ' Table object (Users)
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(value As cUsers)
                ParentPage.Users = value
            End Set
        End Property

        ' Page header/footer
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Record count
        Public DisplayRecs As Integer
        ''' <summary>
        ''' Paging state used only by SetUpStartRec. DisplayRecs is the page size; StartRec and
        ''' StopRec are 1-based record positions.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public RecCnt As Integer

        ' Record key
        Public RecKey As New Hashtable()
        ' Search filters
        Public SearchWhere As String = "" ' Search where clause

        ' Master/Detail
        Public DbMasterFilter As String ' Master filter
        Public DbDetailFilter As String ' Detail filter
        Public MasterRecordExists As Boolean

        ' Export options
        Public ExportOptions As cListOptions

        ' Pager
        Public Pager As Object

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The constructor wires the page to its parent and tables. It also reads the record
            ' key from the query string and builds every export URL, all before Page_Init runs.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "CompanyApplicationServices_Archive_view"
            m_PageObjTypeName = "cCompanyApplicationServices_Archive_view"

            ' Language object
            If Language Is Nothing Then
                ' Language is created only if no object exists yet, so an existing instance is
                ' reused.
                Language = New cLanguage(Me)
            End If

            ' Table object (CompanyApplicationServices_Archive)
            If CompanyApplicationServices_Archive Is Nothing Then
                ' Each table object is created only when ParentPage does not already hold one, so
                ' an existing instance is reused rather than replaced.
                CompanyApplicationServices_Archive = New cCompanyApplicationServices_Archive(Me)
            End If

            ' Table object (CompanyApplicationServices)
            If CompanyApplicationServices Is Nothing Then
                CompanyApplicationServices = New cCompanyApplicationServices(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name
            m_TableName = "CompanyApplicationServices_Archive"

            ' Table object (CompanyApplicationServices_Archive)
            m_Table = CompanyApplicationServices_Archive
            ' m_Table and CurrentTable both point at the archive table, which is the table this
            ' page shows.
            CurrentTable = CompanyApplicationServices_Archive

            ' Export options
            Dim sKey As String = ""
            ' The key suffix is added only when ID is present. For ID=42, sKey is "&ID=42" and
            ' ExportPrintUrl becomes PageUrl followed by "export=print&ID=42".
            If ew_NotEmpty(ew_Get("ID")) Then
                RecKey.Item("ID") = ew_Get("ID")
                sKey &= "&ID=" & ew_UrlEncode(RecKey.Item("ID"))
            End If
            ExportPrintUrl = PageUrl & "export=print" & sKey
            ExportHtmlUrl = PageUrl & "export=html" & sKey
            ExportExcelUrl = PageUrl & "export=excel" & sKey
            ExportWordUrl = PageUrl & "export=word" & sKey
            ExportXmlUrl = PageUrl & "export=xml" & sKey
            ExportCsvUrl = PageUrl & "export=csv" & sKey
            ExportPdfUrl = PageUrl & "export=pdf" & sKey

            ' Open connection
            If Conn Is Nothing Then
                ' One connection is opened per page object unless one already exists.
                ' Page_Terminate disposes it.
                Conn = New cConnection()
            End If

            ' Initialize
            ExportOptions = New cListOptions()
            ' Export links are rendered as span items separated by two non-breaking spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page Initialize event
        '
        Public Sub Page_Init()

            ' Create security object
            Security = New cAdvancedSecurity(Me)

            ' Check security
            If Not Security.IsLoggedIn() Then
                ' An auto-login is tried once before the user is treated as logged out.
                Security.AutoLogin()
            End If
            If Not Security.IsLoggedIn() Then
                ' SaveLastUrl stores the current URL before the redirect to login.
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The user level for this table loads between its two hooks, and the login check is
            ' repeated afterwards.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Check permission
            If Not Security.CanView Then
                ' A logged-in user without view rights is sent to the list page instead of the
                ' login page.
                Security.SaveLastUrl()
                Page_Terminate("CompanyApplicationServices_Archivelist.aspx")
            End If

            ' Call Security.UserID_Loading event
            Security.UserID_Loading()

            ' Load User ID
            If Security.IsLoggedIn() Then
                ' The user ID is loaded only for a logged-in user, between the UserID_Loading and
                ' UserID_Loaded hooks.
                Security.LoadUserID()
            End If

            ' Call Security.UserID_Loaded event
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' The export mode comes from the query-string "export" first, then from a posted
                ' "exporttype". When neither is given, the current URL is saved as ExportReturnUrl
                ' instead.
                CompanyApplicationServices_Archive.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                CompanyApplicationServices_Archive.Export = ew_Post("exporttype")
            Else
                CompanyApplicationServices_Archive.ExportReturnUrl = ew_CurrentUrl()
            End If
            ' These globals carry the export mode and the export file name to the page header.
            gsExport = CompanyApplicationServices_Archive.Export ' Get export parameter, used in header
            gsExportFile = CompanyApplicationServices_Archive.TableVar ' Get export file, used in header

            ' Setup export options
            If ew_Get("ID") <> "" Then
                ' The record ID is appended with an underscore. For a TableVar of X and ID 42, the
                ' export file name becomes X_42.
                If gsExportFile <> "" Then gsExportFile &= "_"
                gsExportFile &= ew_Get("ID")
            End If
            ' SetupExportOptions depends on Export and RecKey being set, so it runs after them.
            ' The parent's Page_Loading and then the local Page_Load hook run last.
            SetupExportOptions()
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup without navigation: an empty URL makes Page_Terminate skip the redirect.
            Page_Terminate("")
        End Sub

        '
        ' Page Terminate event
        '
        Public Sub Page_Terminate(url As String)
            ' The unload hooks run before anything is disposed, so they can still use the
            ' connection and the tables.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Global page terminating event
            Dim sRedirectUrl As String = url
            ' Page_Redirecting receives the URL ByRef and may change or clear it. An empty result
            ' means no redirect.
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()
            ' The connection and all three table objects are disposed on every call, whether or
            ' not a redirect follows.
            CompanyApplicationServices_Archive.Dispose()
            CompanyApplicationServices.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Buffered output is cleared before redirecting. The single-argument
                ' Response.Redirect also ends the current response.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            ' A non-empty sReturnUrl collects the reasons to leave for the list page. It is acted
            ' on once, after the key and the record have been checked.
            Dim sReturnUrl As String = ""
            If IsPageRequest() Then ' Validate request
                If ew_Get("ID") <> "" Then
                    ' The ID from the query string is set on the ID field and also recorded in
                    ' RecKey.
                    CompanyApplicationServices_Archive.ID.QueryStringValue = ew_Get("ID")
                    RecKey.Item("ID") = CompanyApplicationServices_Archive.ID.QueryStringValue
                Else
                    ' A view request without an ID cannot name a record, so the page goes back to
                    ' the list.
                    sReturnUrl = "CompanyApplicationServices_Archivelist.aspx" ' Return to list
                End If

                ' Get action
                CompanyApplicationServices_Archive.CurrentAction = "I" ' Display form
                ' CurrentAction is always set to "I" just above, so the Select always takes the
                ' record-loading branch.
                Dim sAction As String = CompanyApplicationServices_Archive.CurrentAction
                Select Case sAction
                    Case "I" ' Get a record to display
                        If Not LoadRow() Then ' Load record based on key
                            ' NoRecord is added only when no other message is queued. This keeps a
                            ' database error text from LoadRow from being followed by a second "no
                            ' record" message.
                            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                                FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                            End If
                            sReturnUrl = "CompanyApplicationServices_Archivelist.aspx" ' No matching record, return to list
                        End If
                End Select
            Else
                sReturnUrl = "CompanyApplicationServices_Archivelist.aspx" ' Not page request, return to list
            End If
            ' Page_Terminate disposes the tables and redirects when a return URL was set.
            If sReturnUrl <> "" Then
                Page_Terminate(sReturnUrl)
            End If

            ' Render row
            CompanyApplicationServices_Archive.RowType = 1
            ' RowType 1 is the view case that RenderRow checks for. ResetAttrs runs before
            ' rendering.
            CompanyApplicationServices_Archive.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Set up Starting Record parameters
        '
        Public Sub SetUpStartRec()
            ' A page size of 0 returns at once, which also keeps the integer divisions below from
            ' dividing by zero.
            If DisplayRecs = 0 Then
                Return
            End If
            If IsPageRequest() Then ' Validate request
                ' A numeric "start" is taken as the first record position as given. Its page
                ' alignment is checked further down.
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    CompanyApplicationServices_Archive.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then ' Check for "pageno" parameter
                    ' Page numbers map to page starts. With DisplayRecs 10 and TotalRecs 45,
                    ' pageno 3 gives 21, while pageno 9 gives 81 and is capped to the last page
                    ' start, ((45-1)\10)*10+1 = 41.
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    CompanyApplicationServices_Archive.StartRecordNumber = StartRec
                End If
            End If
            ' Whatever was set above, StartRec is re-read from the table object, so a value saved
            ' there earlier is used when the request has no paging parameters.
            StartRec = CompanyApplicationServices_Archive.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                ' Non-positive starts become 1. When TotalRecs is 0 and StartRec is positive, the
                ' next branch gives ((0-1)\10)*10+1 = 1, because VB's integer division truncates
                ' -1\10 to 0.
                StartRec = 1
                CompanyApplicationServices_Archive.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                CompanyApplicationServices_Archive.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' Starts are snapped down to a page boundary. With DisplayRecs 10, a start of 23
                ' gives (23-1) Mod 10 = 2, so it becomes (22\10)*10+1 = 21.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                CompanyApplicationServices_Archive.StartRecordNumber = StartRec
            End If
        End Sub

        'Load Row based on key values
        Public Function LoadRow() As Boolean
            ' Returns True only when the key filter matched a row and its values were copied into
            ' the fields. It returns False when no row matched or when reading threw.
            Dim dr As SqlDataReader = Nothing
            ' Call Row Selecting event
            Dim sFilter As String = CompanyApplicationServices_Archive.KeyFilter
            ' Row_Selecting receives the key filter ByRef and may change it before it is applied.
            CompanyApplicationServices_Archive.Row_Selecting(sFilter)

            ' Load SQL based on filter
            CompanyApplicationServices_Archive.CurrentFilter = sFilter
            ' The SQL is read only after CurrentFilter is set, so the statement includes the key
            ' filter.
            Dim sSql As String = CompanyApplicationServices_Archive.SQL
            ' An error while reading is reported as the failure message.
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' When there is no row, the method returns False, and the Finally block still
                ' closes the temporary reader.
                If Not dr.Read() Then
                    Return False
                End If
                LoadRowValues(dr) ' Load row values
            Catch e As Exception
                ' The exception text goes to FailureMessage. That makes the failure-message check
                ' in Page_Main skip the NoRecord phrase.
                FailureMessage = e.Message
                Return False
            Finally
                ' Runs on success, on no row and on error, so the temporary reader is always
                ' released.
                Conn.CloseTempDataReader()
            End Try
            Return True
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves every field value unchanged.
            If dr Is Nothing Then
                Return
            End If
            ' Conn.GetRow turns the reader's current row into an ordered dictionary keyed by
            ' column name.
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            CompanyApplicationServices_Archive.Row_Selected(row)
            ' Row_Selected runs before the copy, so any change it makes to the row dictionary
            ' reaches the fields.
            CompanyApplicationServices_Archive.ID.DbValue = row("ID")
            CompanyApplicationServices_Archive.ComAppServ_ID.DbValue = row("ComAppServ_ID")
            CompanyApplicationServices_Archive.CompanyID.DbValue = row("CompanyID")
            CompanyApplicationServices_Archive.ApplicationID.DbValue = row("ApplicationID")
            CompanyApplicationServices_Archive.ApplicationServiceID.DbValue = row("ApplicationServiceID")
            CompanyApplicationServices_Archive.FromDate.DbValue = row("FromDate")
            CompanyApplicationServices_Archive.ToDate.DbValue = row("ToDate")
            CompanyApplicationServices_Archive.Notes.DbValue = row("Notes")
            ' Bit columns are stored as the strings "1" or "0", which is the form RenderRow
            ' compares against. Any value ew_ConvertToBool does not treat as true becomes "0".
            CompanyApplicationServices_Archive.IsActive.DbValue = Iif(ew_ConvertToBool(row("IsActive")), "1", "0")
            CompanyApplicationServices_Archive.Price.DbValue = row("Price")
            CompanyApplicationServices_Archive.CurrencyID.DbValue = row("CurrencyID")
            CompanyApplicationServices_Archive.IsPaid.DbValue = Iif(ew_ConvertToBool(row("IsPaid")), "1", "0")
            CompanyApplicationServices_Archive.PayDate.DbValue = row("PayDate")
            ' The Email column is loaded into the field named zEmail.
            CompanyApplicationServices_Archive.zEmail.DbValue = row("Email")
            CompanyApplicationServices_Archive.UserID_Add.DbValue = row("UserID_Add")
            CompanyApplicationServices_Archive.Date_Add.DbValue = row("Date_Add")
            CompanyApplicationServices_Archive.UserID_Edit.DbValue = row("UserID_Edit")
            CompanyApplicationServices_Archive.Date_Edit.DbValue = row("Date_Edit")
            CompanyApplicationServices_Archive.Action.DbValue = row("Action")
            CompanyApplicationServices_Archive.ActionDate.DbValue = row("ActionDate")
        End Sub

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Initialize URLs
            AddUrl = CompanyApplicationServices_Archive.AddUrl
            ' The action URLs are refreshed from the table object each time a row is rendered.
            EditUrl = CompanyApplicationServices_Archive.EditUrl
            CopyUrl = CompanyApplicationServices_Archive.CopyUrl
            DeleteUrl = CompanyApplicationServices_Archive.DeleteUrl
            ListUrl = CompanyApplicationServices_Archive.ListUrl

            ' Call Row_Rendering event
            CompanyApplicationServices_Archive.Row_Rendering()

            ' Display values, links and tooltips are set only for the view row type. For other row
            ' types only the two hooks run.
            If CompanyApplicationServices_Archive.RowType = 1 Then ' View row

                ' CompanyID
                If ew_NotEmpty(CompanyApplicationServices_Archive.CompanyID.CurrentValue) Then
                    ' Key columns are shown as looked-up names. A non-empty value is put through
                    ' ew_AdjustSql, used to query the lookup table, and replaced by the first name
                    ' returned.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    ' sWhereWrk is always empty at this point, so the AND branch never fires. For
                    ' CompanyID 7 the statement becomes SELECT [Name_Unused] FROM [dbo].[Company]
                    ' WHERE ([CompanyID] = 7) ORDER BY [Name_Unused] Asc.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' Only the first row is read. When nothing matches, the raw key value is shown
                    ' instead of a name.
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        CompanyApplicationServices_Archive.CompanyID.ViewValue = CompanyApplicationServices_Archive.CompanyID.CurrentValue
                    End If
                    ' Each lookup closes its temporary reader before the next lookup opens
                    ' another, the same pairing LoadRow keeps.
                    Conn.CloseTempDataReader()
                Else
                    ' An empty key is shown as DBNull and causes no query.
                    CompanyApplicationServices_Archive.CompanyID.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.CompanyID.ViewCustomAttributes = ""

                ' ApplicationID
                If ew_NotEmpty(CompanyApplicationServices_Archive.ApplicationID.CurrentValue) Then
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.ApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [ApplicationName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        CompanyApplicationServices_Archive.ApplicationID.ViewValue = CompanyApplicationServices_Archive.ApplicationID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices_Archive.ApplicationID.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.ApplicationID.ViewCustomAttributes = ""

                ' ApplicationServiceID
                If ew_NotEmpty(CompanyApplicationServices_Archive.ApplicationServiceID.CurrentValue) Then
                    sFilterWrk = "[ApplicationServiceID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.ApplicationServiceID.CurrentValue) & ""
                    ' This lookup and both user lookups have no ORDER BY, so they show whichever
                    ' matching row the server returns first.
                    sSqlWrk = "SELECT [ServiceName] FROM [dbo].[ApplicationServices]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.ApplicationServiceID.ViewValue = drWrk("ServiceName")
                    Else
                        CompanyApplicationServices_Archive.ApplicationServiceID.ViewValue = CompanyApplicationServices_Archive.ApplicationServiceID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices_Archive.ApplicationServiceID.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.ApplicationServiceID.ViewCustomAttributes = ""

                ' FromDate
                CompanyApplicationServices_Archive.FromDate.ViewValue = CompanyApplicationServices_Archive.FromDate.CurrentValue
                ' FromDate, ToDate and PayDate are formatted with ew_FormatDateTime style 7,
                ' Date_Add and Date_Edit with style 11, and ActionDate is shown as stored.
                CompanyApplicationServices_Archive.FromDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices_Archive.FromDate.ViewValue, 7)
                CompanyApplicationServices_Archive.FromDate.ViewCustomAttributes = ""

                ' ToDate
                CompanyApplicationServices_Archive.ToDate.ViewValue = CompanyApplicationServices_Archive.ToDate.CurrentValue
                CompanyApplicationServices_Archive.ToDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices_Archive.ToDate.ViewValue, 7)
                CompanyApplicationServices_Archive.ToDate.ViewCustomAttributes = ""

                ' Notes
                CompanyApplicationServices_Archive.Notes.ViewValue = CompanyApplicationServices_Archive.Notes.CurrentValue
                CompanyApplicationServices_Archive.Notes.ViewCustomAttributes = ""

                ' IsActive
                If Convert.ToString(CompanyApplicationServices_Archive.IsActive.CurrentValue) = "1" Then
                    ' Only the exact string "1" counts as set, and it shows tag caption 1 or "Y".
                    ' Anything else, including DBNull, shows caption 2 or "N".
                    CompanyApplicationServices_Archive.IsActive.ViewValue = Iif(CompanyApplicationServices_Archive.IsActive.FldTagCaption(1) <> "", CompanyApplicationServices_Archive.IsActive.FldTagCaption(1), "Y")
                Else
                    CompanyApplicationServices_Archive.IsActive.ViewValue = Iif(CompanyApplicationServices_Archive.IsActive.FldTagCaption(2) <> "", CompanyApplicationServices_Archive.IsActive.FldTagCaption(2), "N")
                End If
                CompanyApplicationServices_Archive.IsActive.ViewCustomAttributes = ""

                ' Price
                CompanyApplicationServices_Archive.Price.ViewValue = CompanyApplicationServices_Archive.Price.CurrentValue
                ' Price is shown as stored, without number formatting.
                CompanyApplicationServices_Archive.Price.ViewCustomAttributes = ""

                ' CurrencyID
                If ew_NotEmpty(CompanyApplicationServices_Archive.CurrencyID.CurrentValue) Then
                    ' The currency name is looked up by the same pattern as CompanyID, from the
                    ' Currency table.
                    sFilterWrk = "[CurrencyID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.CurrencyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Currency]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.CurrencyID.ViewValue = drWrk("Name_Unused")
                    Else
                        CompanyApplicationServices_Archive.CurrencyID.ViewValue = CompanyApplicationServices_Archive.CurrencyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices_Archive.CurrencyID.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.CurrencyID.ViewCustomAttributes = ""

                ' IsPaid
                If Convert.ToString(CompanyApplicationServices_Archive.IsPaid.CurrentValue) = "1" Then
                    ' Same "1" test and captions as IsActive.
                    CompanyApplicationServices_Archive.IsPaid.ViewValue = Iif(CompanyApplicationServices_Archive.IsPaid.FldTagCaption(1) <> "", CompanyApplicationServices_Archive.IsPaid.FldTagCaption(1), "Y")
                Else
                    CompanyApplicationServices_Archive.IsPaid.ViewValue = Iif(CompanyApplicationServices_Archive.IsPaid.FldTagCaption(2) <> "", CompanyApplicationServices_Archive.IsPaid.FldTagCaption(2), "N")
                End If
                CompanyApplicationServices_Archive.IsPaid.ViewCustomAttributes = ""

                ' PayDate
                CompanyApplicationServices_Archive.PayDate.ViewValue = CompanyApplicationServices_Archive.PayDate.CurrentValue
                CompanyApplicationServices_Archive.PayDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices_Archive.PayDate.ViewValue, 7)
                CompanyApplicationServices_Archive.PayDate.ViewCustomAttributes = ""

                ' zEmail
                CompanyApplicationServices_Archive.zEmail.ViewValue = CompanyApplicationServices_Archive.zEmail.CurrentValue
                CompanyApplicationServices_Archive.zEmail.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(CompanyApplicationServices_Archive.UserID_Add.CurrentValue) Then
                    ' Both the adding and the editing user are resolved against [UserID] in the
                    ' Users table and shown by FullName.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        CompanyApplicationServices_Archive.UserID_Add.ViewValue = CompanyApplicationServices_Archive.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices_Archive.UserID_Add.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                CompanyApplicationServices_Archive.Date_Add.ViewValue = CompanyApplicationServices_Archive.Date_Add.CurrentValue
                CompanyApplicationServices_Archive.Date_Add.ViewValue = ew_FormatDateTime(CompanyApplicationServices_Archive.Date_Add.ViewValue, 11)
                CompanyApplicationServices_Archive.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(CompanyApplicationServices_Archive.UserID_Edit.CurrentValue) Then
                    ' Same lookup as UserID_Add, applied to the editing user's ID.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyApplicationServices_Archive.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices_Archive.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        CompanyApplicationServices_Archive.UserID_Edit.ViewValue = CompanyApplicationServices_Archive.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices_Archive.UserID_Edit.ViewValue = DBNull.Value
                End If
                CompanyApplicationServices_Archive.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                CompanyApplicationServices_Archive.Date_Edit.ViewValue = CompanyApplicationServices_Archive.Date_Edit.CurrentValue
                CompanyApplicationServices_Archive.Date_Edit.ViewValue = ew_FormatDateTime(CompanyApplicationServices_Archive.Date_Edit.ViewValue, 11)
                CompanyApplicationServices_Archive.Date_Edit.ViewCustomAttributes = ""

                ' Action
                CompanyApplicationServices_Archive.Action.ViewValue = CompanyApplicationServices_Archive.Action.CurrentValue
                CompanyApplicationServices_Archive.Action.ViewCustomAttributes = ""

                ' ActionDate
                CompanyApplicationServices_Archive.ActionDate.ViewValue = CompanyApplicationServices_Archive.ActionDate.CurrentValue
                ' ActionDate, unlike the other date columns, gets no date formatting.
                CompanyApplicationServices_Archive.ActionDate.ViewCustomAttributes = ""

                ' CompanyID
                CompanyApplicationServices_Archive.CompanyID.LinkCustomAttributes = ""
                ' These fields are rendered as plain text with no link and no tooltip.
                CompanyApplicationServices_Archive.CompanyID.HrefValue = ""
                CompanyApplicationServices_Archive.CompanyID.TooltipValue = ""

                ' ApplicationID
                CompanyApplicationServices_Archive.ApplicationID.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.ApplicationID.HrefValue = ""
                CompanyApplicationServices_Archive.ApplicationID.TooltipValue = ""

                ' ApplicationServiceID
                CompanyApplicationServices_Archive.ApplicationServiceID.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.ApplicationServiceID.HrefValue = ""
                CompanyApplicationServices_Archive.ApplicationServiceID.TooltipValue = ""

                ' FromDate
                CompanyApplicationServices_Archive.FromDate.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.FromDate.HrefValue = ""
                CompanyApplicationServices_Archive.FromDate.TooltipValue = ""

                ' ToDate
                CompanyApplicationServices_Archive.ToDate.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.ToDate.HrefValue = ""
                CompanyApplicationServices_Archive.ToDate.TooltipValue = ""

                ' Notes
                CompanyApplicationServices_Archive.Notes.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.Notes.HrefValue = ""
                CompanyApplicationServices_Archive.Notes.TooltipValue = ""

                ' IsActive
                CompanyApplicationServices_Archive.IsActive.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.IsActive.HrefValue = ""
                CompanyApplicationServices_Archive.IsActive.TooltipValue = ""

                ' Price
                CompanyApplicationServices_Archive.Price.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.Price.HrefValue = ""
                CompanyApplicationServices_Archive.Price.TooltipValue = ""

                ' CurrencyID
                CompanyApplicationServices_Archive.CurrencyID.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.CurrencyID.HrefValue = ""
                CompanyApplicationServices_Archive.CurrencyID.TooltipValue = ""

                ' IsPaid
                CompanyApplicationServices_Archive.IsPaid.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.IsPaid.HrefValue = ""
                CompanyApplicationServices_Archive.IsPaid.TooltipValue = ""

                ' PayDate
                CompanyApplicationServices_Archive.PayDate.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.PayDate.HrefValue = ""
                CompanyApplicationServices_Archive.PayDate.TooltipValue = ""

                ' zEmail
                CompanyApplicationServices_Archive.zEmail.LinkCustomAttributes = ""
                ' A mail link is built only when the stored email is not DBNull. Otherwise
                ' HrefValue is empty and no link is shown.
                If Not IsDBNull(CompanyApplicationServices_Archive.zEmail.CurrentValue) Then
                    ' The link target is "mailto:" followed by the display value, or by the raw
                    ' value when the display value is empty.
                    CompanyApplicationServices_Archive.zEmail.HrefValue = "mailto:" & Iif(ew_NotEmpty(CompanyApplicationServices_Archive.zEmail.ViewValue), Convert.ToString(CompanyApplicationServices_Archive.zEmail.ViewValue), Convert.ToString(CompanyApplicationServices_Archive.zEmail.CurrentValue)) ' Add prefix/suffix
                    CompanyApplicationServices_Archive.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    ' In export mode the href is passed through ew_ConvertFullUrl.
                    If CompanyApplicationServices_Archive.Export <> "" Then CompanyApplicationServices_Archive.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(CompanyApplicationServices_Archive.zEmail.HrefValue))
                Else
                    CompanyApplicationServices_Archive.zEmail.HrefValue = ""
                End If
                CompanyApplicationServices_Archive.zEmail.TooltipValue = ""

                ' UserID_Add
                CompanyApplicationServices_Archive.UserID_Add.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.UserID_Add.HrefValue = ""
                CompanyApplicationServices_Archive.UserID_Add.TooltipValue = ""

                ' Date_Add
                CompanyApplicationServices_Archive.Date_Add.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.Date_Add.HrefValue = ""
                CompanyApplicationServices_Archive.Date_Add.TooltipValue = ""

                ' UserID_Edit
                CompanyApplicationServices_Archive.UserID_Edit.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.UserID_Edit.HrefValue = ""
                CompanyApplicationServices_Archive.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                CompanyApplicationServices_Archive.Date_Edit.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.Date_Edit.HrefValue = ""
                CompanyApplicationServices_Archive.Date_Edit.TooltipValue = ""

                ' Action
                CompanyApplicationServices_Archive.Action.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.Action.HrefValue = ""
                CompanyApplicationServices_Archive.Action.TooltipValue = ""

                ' ActionDate
                CompanyApplicationServices_Archive.ActionDate.LinkCustomAttributes = ""
                CompanyApplicationServices_Archive.ActionDate.HrefValue = ""
                CompanyApplicationServices_Archive.ActionDate.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If CompanyApplicationServices_Archive.RowType <> 6 Then
                ' Row_Rendered is called for every row type except 6. On this page RowType is 1,
                ' so it always runs.
                CompanyApplicationServices_Archive.Row_Rendered()
            End If
        End Sub

        '
        ' Setup export options
        '
        Public Sub SetupExportOptions()
            Dim oListOpt As cListOption
            ' Eight export options are added, but only print is visible. Excel, Word, HTML, XML,
            ' CSV, PDF and email stay hidden unless other code changes their Visible flag.
            oListOpt = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False
            oListOpt = ExportOptions.Add("email")
            ' The email option passes RecKey as JSON to the client-side dialog and sets sel to
            ' false.
            oListOpt.Body = "<a name=""emf_CompanyApplicationServices_Archive"" id=""emf_CompanyApplicationServices_Archive"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_CompanyApplicationServices_Archive',hdr:ewLanguage.Phrase('ExportToEmail'),key:" & ew_ArrayToJsonAttr(RecKey) & ",sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide all options
            If ew_NotEmpty(CompanyApplicationServices_Archive.Export) Then
                ' While the page is being exported, every option is hidden, including print.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Public Sub ExportPDF(html As String)
            ' Deletes temporary images, writes a fixed notice instead of a PDF, and ends the
            ' response with ew_End.
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub
    End Class

End Class
