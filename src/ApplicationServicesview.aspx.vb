''' <summary>
''' Shows one ApplicationServices record, read-only, chosen by the ApplicationServiceID query-string
''' value. Page_Load creates the nested page object and registers it as CurrentPage. It then calls
''' Page_Init, which checks login, view permission and export mode, before Page_Main, which loads
''' and renders the row. The nested object reaches the table objects, the language object and the
''' connection through the parent page, so it shares them with that page. A missing key, a failed
''' token check or an absent record sends the user to ApplicationServiceslist.aspx. Page_Unload
''' disposes the page object, and that closes the connection and the table objects.
''' </summary>
Public Class ApplicationServicesview
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Created fresh on every Page_Load. Page_Unload tests it for Nothing because it may never have
    ''' been assigned.
    ''' </summary>
    Public ApplicationServices_view As cApplicationServices_view

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        ApplicationServices_view = New cApplicationServices_view(Me)

        ' Set up current page object
        CurrentPage = ApplicationServices_view
        ' Page_Init has to run before Page_Main: it sets up Security and the export mode, and it
        ' may redirect to the login or list page before any rendering happens.
        ApplicationServices_view.Page_Init()

        ' Buffer output and write headers
        Response.Buffer = True
        ew_Header(False)

        ' Page main processing
        ApplicationServices_view.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL. Without a redirect, the unload events
        ' still run and the connection and table objects are still disposed.
        If ApplicationServices_view IsNot Nothing Then ApplicationServices_view.Dispose()
    End Sub

    '
    ' Page Class
    '
    Public Class cApplicationServices_view
        Inherits AspNetMakerPage
        Implements IDisposable

        Dim RsWrk As ArrayList
        ''' <summary>
        ''' Scratch fields that RenderRow uses to build and run its ApplicationID lookup query.
        ''' Their values only matter during one call.
        ''' </summary>
        Dim drWrk As System.Data.Common.DbDataReader
        Dim sSqlWrk As String
        Dim sWhereWrk As String
        Dim sFilterWrk As String
        Dim arwrk() As String
        Dim alwrk As ArrayList
        Dim odwrk As System.Collections.Specialized.OrderedDictionary
        Dim armultiwrk() As String ' Multi-select

        ''' <summary>
        ''' Reading returns the text stored under a session key. Assigning passes the stored text
        ''' and the new text through ew_AddMessage instead of overwriting the key directly.
        ''' ShowMessage empties the key once the text has been written, so a message set before a
        ''' redirect appears on the next page shown.
        ''' </summary>
        Public Property Message() As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Message"), String)
            End Get
            Set(ByVal amsg As String)
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMsg, amsg)
                ew_Session("Travel_System_Centralized_Message") = sMsg
            End Set
        End Property

        ''' <summary>
        ''' Uses the same session pattern as Message, under its own key. LoadRow puts exception text
        ''' here, and Page_Main puts the no-record phrase here.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Failure_Message"), String)
            End Get
            Set(ByVal amsg As String)
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMsg, amsg)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMsg
            End Set
        End Property

        ''' <summary>
        ''' Uses the same session pattern as Message, under a separate success key, so all three
        ''' kinds of message can wait at once.
        ''' </summary>
        Public Property SuccessMessage() As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Success_Message"), String)
            End Get
            Set(ByVal amsg As String)
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMsg, amsg)
                ew_Session("Travel_System_Centralized_Success_Message") = sMsg
            End Set
        End Property

        ''' <summary>
        ''' Writes the general, success and failure messages in that order, each with its own CSS
        ''' class. Message_Showing receives each text ByRef before the check and may change or blank
        ''' it. A key is cleared only when its text is non-empty after that hook.
        ''' </summary>
        Sub ShowMessage()
            Dim sMsg As String
            sMsg = Message
            Message_Showing(sMsg, "")
            If ew_NotEmpty(sMsg) Then
                ew_Write("<p class=""ewMessage"">" & sMsg & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            sMsg = SuccessMessage
            Message_Showing(sMsg, "success")
            If ew_NotEmpty(sMsg) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sMsg & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            sMsg = FailureMessage
            Message_Showing(sMsg, "failure")
            If ew_NotEmpty(sMsg) Then
                ew_Write("<p class=""ewErrorMessage"">" & sMsg & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' Always ends in "?" or "&" so callers can append a parameter straight away. With
                ' the token enabled the result is the current page plus "?t=" & TableVar & "&", so
                ' the print URL later becomes
                ' "...?t=<TableVar>&export=print&ApplicationServiceID=7".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ApplicationServices.UseTokenInUrl Then sUrl &= "t=" & ApplicationServices.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Sub ShowPageHeader()
            ' Page_DataRendering gets the header ByRef and may rewrite it. Nothing is written if
            ' the result is empty.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Sub ShowPageFooter()
            ' Works like ShowPageHeader, but uses the footer and the Page_DataRendered hook.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Function IsPageRequest() As Boolean
            ' When tokens are off, every request counts as a page request. Otherwise a posted form
            ' "t" is compared with TableVar first, and a non-empty query-string "t" then replaces
            ' that result. If neither is present the answer stays False.
            If ApplicationServices.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (ApplicationServices.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then bPageRequest = (ApplicationServices.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As ApplicationServicesview
            Get
                ' m_ParentPage is set in the constructor to the ASP.NET page passed in, so this
                ' cast gives back that page.
                Return CType(m_ParentPage, ApplicationServicesview)
            End Get
        End Property

        ' Table object (ApplicationServices)
        Public Property ApplicationServices() As cApplicationServices
            Get
                ' Both table properties are stored on the parent page rather than on this object,
                ' so any other page object under the same parent sees the same instance.
                Return ParentPage.ApplicationServices
            End Get
            Set(ByVal v As cApplicationServices)
                ParentPage.ApplicationServices = v
            End Set
        End Property

        ' Table object (Users)
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' Constructor
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The parent page has to be stored first, because the Language, ApplicationServices
            ' and Users properties below read and write through it.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "ApplicationServices_view"
            m_PageObjTypeName = "cApplicationServices_view"

            ' Language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Table object (ApplicationServices)
            If ApplicationServices Is Nothing Then ApplicationServices = New cApplicationServices(Me)

            ' Table object (Users)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table Name
            m_TableName = "ApplicationServices"

            ' Initialize table object
            m_Table = ApplicationServices
            ' The table object has to exist before the export URLs are built, since PageUrl reads
            ' UseTokenInUrl and TableVar from it.
            CurrentTable = ApplicationServices

            ' Export options
            Dim sExportQs As String = ""
            ' The record key from the query string goes into RecKey and is URL-encoded into every
            ' export link, so an exported page shows the same record. For example, ID 7 adds
            ' "&ApplicationServiceID=7".
            If ew_NotEmpty(ew_Get("ApplicationServiceID")) Then
                RecKey("ApplicationServiceID") = ew_Get("ApplicationServiceID")
                sExportQs &= "&ApplicationServiceID=" & ew_UrlEncode(RecKey("ApplicationServiceID"))
            End If
            ExportPrintUrl = PageUrl & "export=print" & sExportQs
            ExportHtmlUrl = PageUrl & "export=html" & sExportQs
            ExportExcelUrl = PageUrl & "export=excel" & sExportQs
            ExportWordUrl = PageUrl & "export=word" & sExportQs
            ExportXmlUrl = PageUrl & "export=xml" & sExportQs
            ExportCsvUrl = PageUrl & "export=csv" & sExportQs
            ExportPdfUrl = PageUrl & "export=pdf" & sExportQs

            ' Init object
            If Conn Is Nothing Then Conn = New cConnection()
            ' The export links are kept in a list options collection rendered inside span tags and
            ' separated by two non-breaking spaces. SetupExportOptions fills it.
            ExportOptions = New cListOptions()
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' Page_Init
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Auto-login is tried first. If the user is still not logged in, the last URL is saved
            ' so login.aspx can return here.
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The user level for this table is loaded between the two permission events. The login
            ' check is then repeated because loading may have changed the session state.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without view permission goes back to the list page instead of the
            ' login page.
            If Not Security.CanView Then
                Security.SaveLastUrl()
                Page_Terminate("ApplicationServiceslist.aspx") ' Return to list
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in session, but the events on either side
            ' always run.
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Setup export options
            If ew_Get("export") <> "" Then
                ' The export type comes from the query-string "export" first, then from a posted
                ' "exporttype". Only a normal display records the current URL as the place to
                ' return to after an export.
                ApplicationServices.Export = ew_Get("export")
            ElseIf (ew_Post("exporttype") <> "") Then
                ApplicationServices.Export = ew_Post("exporttype")
            Else
                ApplicationServices.ExportReturnUrl = ew_CurrentUrl()
            End If
            ' These globals are read by the shared header. The export file name is TableVar, then
            ' "_" only if that is non-empty, then the requested ID; for example TableVar plus "_7"
            ' for ID 7.
            gsExport = ApplicationServices.Export ' Get export parameter, used in header
            gsExportFile = ApplicationServices.TableVar ' Get export file, used in header
            If (ew_Get("ApplicationServiceID") <> "") Then
                If (gsExportFile <> "") Then gsExportFile &= "_"

                gsExportFile &= ew_Get("ApplicationServiceID")
            End If

            ' Setup export options
            SetupExportOptions()

            ' Global Page Loading event (in userfn*.vb)
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Uses an empty URL, so disposing the page cleans up without redirecting.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        ' - Called when the current Page is about to terminate
        '
        Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Global Page Redirecting event (in userfn*.vb)
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up connections
            ApplicationServices.Dispose()

            ' Page_Unload, the global unloaded event and Page_Redirecting all run before the
            ' resources are released. Page_Redirecting takes the URL ByRef.
            Users.Dispose()

            ' Go to url if specified
            If ew_NotEmpty(url) Then
                ' The buffered output is cleared first so nothing already written goes to the
                ' browser. In ASP.NET, Redirect with one argument ends the response, so code after
                ' a Page_Terminate call with a URL does not run.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main
        '
        Sub Page_Main()
            ' An empty return URL means "stay and render". Any non-empty value set below leads to
            ' a redirect before rendering.
            Dim sReturnUrl As String = ""
            If IsPageRequest() Then ' Validate request
                If (ew_Get("ApplicationServiceID") <> "") Then
                    ' The key field's query-string value is set here, before LoadRow builds its
                    ' filter from the table's KeyFilter. Without an ID the page cannot show a
                    ' record and returns to the list.
                    ApplicationServices.ApplicationServiceID.QueryStringValue = ew_Get("ApplicationServiceID")
                    RecKey("ApplicationServiceID") = ApplicationServices.ApplicationServiceID.QueryStringValue
                Else
                    sReturnUrl = "ApplicationServiceslist.aspx" ' Return to list
                End If

                ' Initialize
                ApplicationServices.CurrentAction = "I" ' Display

                ' CurrentAction is always "I" at this point, so this Select only ever runs the
                ' display case.
                Select Case ApplicationServices.CurrentAction
                    Case "I" ' Get a record to display
                        If Not LoadRow() Then ' Load record based on key
                            ' The no-record phrase is added only if no message is already waiting.
                            ' For example, when LoadRow caught a database exception, that
                            ' exception text stays as the failure message.
                            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                                FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                            End If
                            sReturnUrl = "ApplicationServiceslist.aspx" ' Return to list
                        End If
                End Select
            Else
                sReturnUrl = "ApplicationServiceslist.aspx" ' Not page request, return to list
            End If
            ' Render state is set only after the redirect decision, so the view rendering runs
            ' only when the request has not been redirected.
            If sReturnUrl <> "" Then Page_Terminate(sReturnUrl)
            ' RowType 1 is the view case that RenderRow checks for. RenderRow skips Row_Rendered
            ' only for RowType 6.
            ApplicationServices.RowType = 1 ' Render as View

            ApplicationServices.ResetAttrs()

            ' Render row
            RenderRow()
        End Sub

        '
        ' Set up Starting Record parameters based on Pager Navigation
        '
        Sub SetUpStartRec()
            ' With zero records per page there is no paging to set up. Returning early also avoids
            ' a division by zero below.
            If DisplayRecs = 0 Then
                Return
            End If

            ' Check for a START parameter
            If IsPageRequest() Then
                ' An explicit "start" takes priority over "pageno". Non-numeric values are ignored
                ' and the stored StartRecordNumber is kept.
                If (ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start"))) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    ApplicationServices.StartRecordNumber = StartRec
                ElseIf (ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno"))) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' For example, DisplayRecs = 10, TotalRecs = 25 and pageno = 5 give 41. The
                    ' last page starts at ((25 - 1) \ 10) * 10 + 1 = 21, so StartRec is capped to
                    ' 21.
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    ApplicationServices.StartRecordNumber = StartRec
                End If
            End If
            ' The checks below apply to whichever value is stored now, whether it came from this
            ' request or an earlier one.
            StartRec = ApplicationServices.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                ApplicationServices.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                ApplicationServices.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                ApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            ' Row_Selecting receives the key filter before it becomes CurrentFilter, and the SQL
            ' is read only afterward, so any change the event makes is used in the query.
            Dim sFilter As String = ApplicationServices.KeyFilter

            ' Call Row Selecting event
            ApplicationServices.Row_Selecting(sFilter)

            ' Set up filter and get SQL
            ApplicationServices.CurrentFilter = sFilter
            Dim sSql As String = ApplicationServices.SQL
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' Only the first row is read. An exception while querying is reported as the
                ' failure message, and the Finally block closes the temporary reader even on
                ' those early returns.
                If dr.Read() Then
                    LoadRowValues(dr) ' Load row values
                    Return True
                Else
                    Return False
                End If
            Catch e As Exception
                FailureMessage = e.Message
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load row values from recordset
        '
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            Dim row As System.Collections.Specialized.OrderedDictionary
            ' A Nothing reader leaves all field values as they were.
            If dr Is Nothing Then Return
            ' The row is turned into an ordered dictionary and given to Row_Selected before the
            ' fields are filled. The keys used below have to match the column names the query
            ' returns.
            row = Conn.GetRow(dr)

            ' Call Row_Selected event
            ApplicationServices.Row_Selected(row)
            ApplicationServices.ApplicationServiceID.DbValue = row("ApplicationServiceID")
            ApplicationServices.ApplicationID.DbValue = row("ApplicationID")
            ApplicationServices.ServiceName.DbValue = row("ServiceName")
            ApplicationServices.ServiceDescription.DbValue = row("ServiceDescription")
        End Sub

        ' Render row values based on field settings
        Sub RenderRow()

            ' Initialize URLs
            AddUrl = ApplicationServices.AddUrl
            ' The navigation URLs are copied from the table object on each render, so they reflect
            ' the current key.
            EditUrl = ApplicationServices.EditUrl
            CopyUrl = ApplicationServices.CopyUrl
            DeleteUrl = ApplicationServices.DeleteUrl
            ListUrl = ApplicationServices.ListUrl

            ' Call Row_Rendering event
            ApplicationServices.Row_Rendering()

            ' View Row
            If ApplicationServices.RowType = 1 Then

                ' ApplicationID
                If ew_NotEmpty(ApplicationServices.ApplicationID.CurrentValue) Then
                    ' The foreign key is shown as the matching ApplicationName. For ApplicationID
                    ' 5 the query is "SELECT [ApplicationName] FROM [dbo].[Application] WHERE
                    ' ([ApplicationID] = 5) ORDER BY [ApplicationName] Asc".
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(ApplicationServices.ApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        ' sWhereWrk has just been set to empty, so the AND branch is never taken
                        ' here and the WHERE clause is just the bracketed filter.
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [ApplicationName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' Only the first match is used. If nothing matches, the raw ID is shown
                    ' instead, so the field is never blank for a non-empty key.
                    If drWrk.Read() Then
                        ApplicationServices.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        ApplicationServices.ApplicationID.ViewValue = ApplicationServices.ApplicationID.CurrentValue
                    End If
                    ' The temporary reader is closed before the next query, since the connection
                    ' hands out one temporary reader at a time through these calls.
                    Conn.CloseTempDataReader()
                Else
                    ' An empty ApplicationID skips the lookup and shows DBNull.
                    ApplicationServices.ApplicationID.ViewValue = DBNull.Value
                End If
                ' The custom attributes are cleared on every render so attributes from an earlier
                ' row or event do not carry over.
                ApplicationServices.ApplicationID.ViewCustomAttributes = ""

                ' ServiceName
                ApplicationServices.ServiceName.ViewValue = ApplicationServices.ServiceName.CurrentValue
                ApplicationServices.ServiceName.ViewCustomAttributes = ""

                ' ServiceDescription
                ApplicationServices.ServiceDescription.ViewValue = ApplicationServices.ServiceDescription.CurrentValue
                ApplicationServices.ServiceDescription.ViewCustomAttributes = ""

                ' ApplicationID
                ApplicationServices.ApplicationID.LinkCustomAttributes = ""
                ' No field in this view links anywhere, so the href and tooltip are cleared for
                ' each field.
                ApplicationServices.ApplicationID.HrefValue = ""
                ApplicationServices.ApplicationID.TooltipValue = ""

                ' ServiceName
                ApplicationServices.ServiceName.LinkCustomAttributes = ""
                ApplicationServices.ServiceName.HrefValue = ""
                ApplicationServices.ServiceName.TooltipValue = ""

                ' ServiceDescription
                ApplicationServices.ServiceDescription.LinkCustomAttributes = ""
                ApplicationServices.ServiceDescription.HrefValue = ""
                ApplicationServices.ServiceDescription.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If ApplicationServices.RowType <> 6 Then
                ApplicationServices.Row_Rendered()
            End If
        End Sub

        ' Set up export options
        Sub SetupExportOptions()
            Dim oListOpt As cListOption

            ' Printer friendly
            oListOpt = ExportOptions.Add("print")
            ' Only the printer-friendly link is visible. The other formats are added but hidden,
            ' so they stay in the collection for code that reads it.
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Export to Excel
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False

            ' Export to Word
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False

            ' Export to Html
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False

            ' Export to Xml
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False

            ' Export to Csv
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False

            ' Export to Pdf
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False

            ' Export to Email
            oListOpt = ExportOptions.Add("email")
            ' The email link carries RecKey as JSON, so the dialog knows which record to send, and
            ' sel:false marks it as a single record rather than a selection.
            oListOpt.Body = "<a name=""emf_ApplicationServices"" id=""emf_ApplicationServices"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_ApplicationServices',hdr:ewLanguage.Phrase('ExportToEmail'),key:" & ew_ArrayToJsonAttr(RecKey) & ",sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options
            If ew_NotEmpty(ApplicationServices.Export) Then
                ' During an export every option is hidden so the links do not appear in the
                ' exported output.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Sub ExportPDF(ByVal html As String)

            ' Handle pdf export
            ew_DeleteTmpImages()
            ' Temporary images are deleted first. The message is then written and ew_End stops the
            ' response, so nothing runs after this call.
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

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
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public RecCnt As Integer
        ''' <summary>
        ''' Holds the record key taken from the query string in the constructor and again in
        ''' Page_Main. It feeds the email link's JSON.
        ''' </summary>
        Public RecKey As New Hashtable
        Public SearchWhere As String = "" ' Search WHERE clause

        ''' <summary>
        ''' Paging and master/detail state used by SetUpStartRec. Nothing in Page_Main assigns the
        ''' paging fields, so DisplayRecs keeps its default of zero unless it is set elsewhere.
        ''' </summary>
        Public DbMasterFilter As String ' Master filter
        Public DbDetailFilter As String ' Detail filter
        Public MasterRecordExists As Boolean

        ' Export options
        Public ExportOptions As cListOptions ' Export options
        Public Pager As Object

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub
    End Class
End Class
