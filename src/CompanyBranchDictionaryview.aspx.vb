Imports System.Data.SqlClient

Public Class CompanyBranchDictionaryview
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Created anew in each Page_Load and disposed in Page_Unload; it stays Nothing if the
    ''' constructor throws, which is why Page_Unload checks it before disposing.
    ''' </summary>
    Public CompanyBranchDictionary_view As cCompanyBranchDictionary_view

    '
    ' Page Load event
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        ' Order matters here. The constructor wires the table, language and connection objects.
        ' CurrentPage is set before Page_Init, which runs the login and permission checks and may
        ' redirect. Only after those checks pass does Page_Main load and render the record.
        CompanyBranchDictionary_view = New cCompanyBranchDictionary_view(Me)
        CurrentPage = CompanyBranchDictionary_view
        CompanyBranchDictionary_view.Page_Init()
        ' With output buffered, Page_Terminate can still clear the response and redirect after
        ' ew_Header has written to it.
        Response.Buffer = True
        ew_Header(False)
        CompanyBranchDictionary_view.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As EventArgs)
        ' Dispose runs Page_Terminate with an empty URL, so the unload hooks run and the
        ' connection and table object are disposed without any redirect.
        If CompanyBranchDictionary_view IsNot Nothing Then CompanyBranchDictionary_view.Dispose()
    End Sub

    '
    ' Class for Page
    '
    Public Class cCompanyBranchDictionary_view
        Inherits AspNetMakerPage
        Implements IDisposable

        ' URLs
        Public AddUrl As String = ""
        ''' <summary>
        ''' Like AddUrl, the edit, delete and list URLs are copied from the table object in
        ''' RenderRow and stay empty until a row has been rendered.
        ''' </summary>
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ListUrl As String = ""
        ''' <summary>
        ''' Built once in the constructor from the two key values in the query string. For
        ''' BranchID=3 and LanguageID=2 it is the current page followed by
        ''' ?export=print&amp;BranchID=3&amp;LanguageID=2, each value URL-encoded.
        ''' </summary>
        Public ExportPrintUrl As String = ""

        ' Message
        Public Property Message() As String
            Get
                ' The getter returns the raw session text; ShowMessage reads it once and clears
                ' the key after writing it.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(v As String)
                ' Assigning does not simply overwrite. The stored text and the new value go
                ' through ew_AddMessage, and the resulting sv is written back. Convert.ToString
                ' gives an empty start when the key is missing. To clear, write "" to the key
                ' directly, as ShowMessage does.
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
                ' Same combine-and-store pattern under the failure key; LoadRow and Page_Main add
                ' their error texts through it.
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
                ' Same pattern under the success key; Page_Main checks it together with
                ' FailureMessage before adding the no-record phrase.
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sv
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Texts are shown in a fixed order: plain, success, failure. Each is first passed to
            ' Message_Showing, which may change or blank it by reference. A session key is cleared
            ' only when its text is written, so a message shows once; if the hook blanks the text,
            ' the stored value stays in session.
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

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' Page_DataRendering may replace the header by reference; nothing is written when the
            ' result is empty.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Page_DataRendered gets the same chance to change the footer before it is written.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Table object (CompanyBranchDictionary)
        Public Property CompanyBranchDictionary() As cCompanyBranchDictionary
            Get
                ' The table object is held on the parent page, so the parent and this page object
                ' share one instance. The constructor creates it only when the parent has none.
                Return ParentPage.CompanyBranchDictionary
            End Get
            Set(value As cCompanyBranchDictionary)
                ParentPage.CompanyBranchDictionary = value
            End Set
        End Property

        ' Page header/footer
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Export options
        Public ExportOptions As cListOptions

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Sets the page identity and creates the language, table and connection objects only
            ' where none exist yet. It also prepares the print link. Security checks and data
            ' access wait for Page_Init and Page_Main.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "CompanyBranchDictionary_view"
            m_PageObjTypeName = "cCompanyBranchDictionary_view"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyBranchDictionary Is Nothing Then CompanyBranchDictionary = New cCompanyBranchDictionary(Me)
            m_TableName = "CompanyBranchDictionary"
            m_Table = CompanyBranchDictionary
            CurrentTable = CompanyBranchDictionary

            ' Export options, for the record of the query string's key
            ExportPrintUrl = ew_CurrentPage() & "?export=print&BranchID=" & ew_UrlEncode(ew_Get("BranchID")) & "&LanguageID=" & ew_UrlEncode(ew_Get("LanguageID"))
            ' Created only when none exists; Page_Terminate disposes it at the end of the request.
            If Conn Is Nothing Then Conn = New cConnection()
            ' Options are wrapped in span tags with two non-breaking spaces between them;
            ' SetupExportOptions adds the single print entry.
            ExportOptions = New cListOptions()
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page Initialize event
        '
        Public Sub Page_Init()
            ' Login is checked twice: after an auto-login attempt, and again after the table
            ' permissions and user level are loaded. A failed check saves the current URL and
            ' redirects to login.aspx. Response.Redirect ends the request, so the later checks do
            ' not run.
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without view permission is sent to the list page instead of the
            ' login page.
            If Not Security.CanView Then
                Security.SaveLastUrl()
                Page_Terminate("CompanyBranchDictionarylist.aspx")
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                CompanyBranchDictionary.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                CompanyBranchDictionary.Export = ew_Post("exporttype")
            Else
                CompanyBranchDictionary.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = CompanyBranchDictionary.Export ' Get export parameter, used in header
            gsExportFile = CompanyBranchDictionary.TableVar ' Get export file, used in header
            ' Runs after Export is known, because it hides the print link when the page is itself
            ' being exported.
            SetupExportOptions()
            ' The parent's Page_Loading runs before this page's own Page_Load hook, and both run
            ' after every security check has passed.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page Terminate event
        '
        Public Sub Page_Terminate(url As String)
            ' Runs the unload hooks, lets Page_Redirecting change the target by reference, then
            ' disposes the connection and table object. With an empty URL it only cleans up.
            ' Page_Init and Page_Main call it with a target; Dispose calls it without one.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            CompanyBranchDictionary.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clear drops the buffered output before Redirect. Redirect then ends the
                ' response, so a caller does not continue past a redirecting Page_Terminate.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            Dim sReturnUrl As String = ""
            ' Both key parts are required. If either is missing, LoadRow still runs, but the page
            ' ends at the list page.
            If ew_Get("BranchID") <> "" AndAlso ew_Get("LanguageID") <> "" Then
                CompanyBranchDictionary.BranchID.QueryStringValue = ew_Get("BranchID")
                CompanyBranchDictionary.LanguageID.QueryStringValue = ew_Get("LanguageID")
            Else
                sReturnUrl = "CompanyBranchDictionarylist.aspx" ' Return to list
            End If
            CompanyBranchDictionary.CurrentAction = "I" ' Display form
            If Not LoadRow() Then ' Load record based on key
                ' The no-record phrase is added only when no other message is pending, so an
                ' exception text already stored by LoadRow is not joined by a second message.
                If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                    FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                End If
                sReturnUrl = "CompanyBranchDictionarylist.aspx" ' No matching record, return to list
            End If
            ' A non-empty return URL redirects and ends the request, so the rendering below
            ' happens only for a loaded record with both keys present.
            If sReturnUrl <> "" Then Page_Terminate(sReturnUrl)
            ' RowType 1 selects the view branch in RenderRow.
            CompanyBranchDictionary.RowType = 1
            CompanyBranchDictionary.ResetAttrs()
            RenderRow()
        End Sub

        ' Load Row based on key values
        Public Function LoadRow() As Boolean
            ' The filter comes from the key values set in Page_Main. Row_Selecting may rewrite it
            ' by reference, and it becomes CurrentFilter before SQL is read. Only the first
            ' matching row is used. An exception becomes FailureMessage and False. The Finally
            ' closes the temp reader on every path, including the early Return False.
            Dim sFilter As String = CompanyBranchDictionary.KeyFilter
            CompanyBranchDictionary.Row_Selecting(sFilter)
            CompanyBranchDictionary.CurrentFilter = sFilter
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(CompanyBranchDictionary.SQL)
                If Not dr.Read() Then Return False
                LoadRowValues(dr)
            Catch e As Exception
                FailureMessage = e.Message
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return True
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves the field values as they were.
            If dr Is Nothing Then Return
            ' Row_Selected sees the row before the fields are filled and can change its entries in
            ' place. Each field then takes the entry named by its FldName; a name absent from the
            ' row yields Nothing, as OrderedDictionary returns Nothing for unknown keys.
            Dim rs As OrderedDictionary = Conn.GetRow(dr)
            CompanyBranchDictionary.Row_Selected(rs)
            For Each fld As cField In CompanyBranchDictionary.Fields.Values
                fld.DbValue = rs(fld.FldName)
            Next
        End Sub

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            AddUrl = CompanyBranchDictionary.AddUrl
            EditUrl = CompanyBranchDictionary.EditUrl
            DeleteUrl = CompanyBranchDictionary.DeleteUrl
            ListUrl = CompanyBranchDictionary.ListUrl
            CompanyBranchDictionary.Row_Rendering()
            ' Only the view row type fills ViewValue. The four plain fields show their current
            ' value unchanged. The two user columns show ew_UserFullName of the stored value, and
            ' the two dates go through ew_FormatDateTime with format 11.
            If CompanyBranchDictionary.RowType = 1 Then ' View row
                With CompanyBranchDictionary
                    For Each fld As cField In New cField() {.BranchID, .LanguageID, .zName, .Address}
                        fld.ViewValue = fld.CurrentValue
                    Next
                    .UserID_Add.ViewValue = ew_UserFullName(.UserID_Add.CurrentValue)
                    .Date_Add.ViewValue = ew_FormatDateTime(.Date_Add.CurrentValue, 11)
                    .UserID_Edit.ViewValue = ew_UserFullName(.UserID_Edit.CurrentValue)
                    .Date_Edit.ViewValue = ew_FormatDateTime(.Date_Edit.CurrentValue, 11)
                End With
            End If
            ' Row_Rendered runs for every row type except 6; Page_Main always sets 1, so here it
            ' always runs.
            If CompanyBranchDictionary.RowType <> 6 Then CompanyBranchDictionary.Row_Rendered()
        End Sub

        '
        ' Setup export options: printer-friendly only, none in an export
        '
        Public Sub SetupExportOptions()
            ' Adds one print option linking to ExportPrintUrl with the PrinterFriendly phrase.
            ' During an export every option is hidden, so the printed page carries no print link.
            Dim oListOpt As cListOption = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            If ew_NotEmpty(CompanyBranchDictionary.Export) Then ExportOptions.HideAllOptions()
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
