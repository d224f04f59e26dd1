Imports System.Data.SqlClient

Public Class CompanyFAQedit
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Created in each Page_Load and disposed in Page_Unload; the Nothing check there covers a
    ''' constructor that threw.
    ''' </summary>
    Public CompanyFAQ_edit As cCompanyFAQ_edit

    ' Working variables of the page's select and checkbox list
    Public emptywrk As Boolean
    Public selwrk As String
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public armultiwrk() As String

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        CompanyFAQ_edit = New cCompanyFAQ_edit(Me)
        ' CurrentPage is set before Page_Init, whose security checks may redirect and end the
        ' request before ew_Header and Page_Main run.
        CurrentPage = CompanyFAQ_edit
        CompanyFAQ_edit.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        CompanyFAQ_edit.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposal is termination with no URL: the hooks run, and the connection and both table
        ' objects are disposed, without a redirect.
        If CompanyFAQ_edit IsNot Nothing Then CompanyFAQ_edit.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cCompanyFAQ_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Reused by RenderRow for each lookup query. The reader is closed before the next query
        ''' opens another.
        ''' </summary>
        Private drWrk As SqlDataReader
        Private sSqlWrk As String

        ' Message
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(value As String)
                ' Assigning combines rather than overwrites. The stored text and the new value go
                ' through ew_AddMessage, and msg is written back. Convert.ToString gives an empty
                ' start when the key is missing.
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
                ' ValidateForm and EditRow add their error texts through this setter, so several
                ' errors from one post build up in the same session key.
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
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Plain, success and failure texts are shown in that order, each after Message_Showing
            ' may change it. A key is cleared only when its text is written, so a message appears
            ' once.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public PageHeader As String = ""
        Public Sub ShowPageHeader()
            ' Page_DataRendering may rewrite the header by reference; an empty result writes
            ' nothing.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header exists, display
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer exists, display
        End Sub

        ' Table object (CompanyFAQ)
        Public Property CompanyFAQ() As cCompanyFAQ
            Get
                ' Held on the parent page, so the parent and this object share one instance; the
                ' constructor creates it only when missing.
                Return ParentPage.CompanyFAQ
            End Get
            Set(value As cCompanyFAQ)
                ParentPage.CompanyFAQ = value
            End Set
        End Property

        ' Table object (CompanyFAQDictionary)
        Public Property CompanyFAQDictionary() As cCompanyFAQDictionary
            Get
                ' The detail table object is created and disposed with the page, though the edit
                ' logic here reads and writes only CompanyFAQ.
                Return ParentPage.CompanyFAQDictionary
            End Get
            Set(value As cCompanyFAQDictionary)
                ParentPage.CompanyFAQDictionary = value
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Sets the page identity and creates the language and both table objects only when the
            ' parent has none. It makes CompanyFAQ the current table and opens a connection if
            ' none exists. Security and form reading wait for Page_Init.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "CompanyFAQ_edit"
            m_PageObjTypeName = "cCompanyFAQ_edit"

            ' Language and table objects
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyFAQ Is Nothing Then CompanyFAQ = New cCompanyFAQ(Me)
            If CompanyFAQDictionary Is Nothing Then CompanyFAQDictionary = New cCompanyFAQDictionary(Me)

            m_TableName = "CompanyFAQ"
            m_Table = CompanyFAQ
            CurrentTable = CompanyFAQ

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An auto-login is tried first, and login is checked again after the table's user
            ' level is loaded. Each failed check saves the URL and redirects to login.aspx, which
            ' ends the request.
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
            ' Edit permission is required; a logged-in user without it is sent to the FAQ list.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("CompanyFAQlist.aspx")
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' Call Page Loading event
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        ' Page_Dispose
        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' Hooks run first, then Page_Redirecting may change the target. The connection and
            ' both table objects are disposed next. Only a non-empty URL triggers Clear and
            ' Redirect, and Redirect ends the response, so the caller does not continue.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()
            CompanyFAQ.Dispose()
            CompanyFAQDictionary.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page main
        '
        Sub Page_Main()

            ' Load key from the query string (a posted form brings it in its hidden field)
            If ew_Get("FAQID") <> "" Then CompanyFAQ.FAQID.QueryStringValue = ew_Get("FAQID")

            ' Process form if post back
            If ObjForm.GetValue("a_edit") <> "" Then
                ' A non-empty a_edit marks a post back and carries the action code. LoadFormValues
                ' then sets every field's CurrentValue, FAQID included, from the posted x_ fields,
                ' replacing the query string key.
                CompanyFAQ.CurrentAction = ObjForm.GetValue("a_edit") ' Get action code
                LoadFormValues() ' Get form values
                If Not ValidateForm() Then
                    ' With the action cleared, neither Case below runs, so the posted values are
                    ' rendered again and FailureMessage holds the validation texts.
                    CompanyFAQ.CurrentAction = "" ' Form error, show the entered values again
                    CompanyFAQ.EventCancelled = True
                End If
            Else
                CompanyFAQ.CurrentAction = "I" ' Default action is display
            End If

            ' Check if valid key
            If ew_Empty(CompanyFAQ.FAQID.CurrentValue) Then Page_Terminate(CompanyFAQ.ReturnUrl) ' Invalid key, return to list
            Select Case CompanyFAQ.CurrentAction
                Case "I" ' Get a record to display
                    If Not LoadRow() Then ' Load record based on key
                        ' LoadRow stores no text of its own, so this phrase is the only message
                        ' added for a missing or failed load.
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate(CompanyFAQ.ReturnUrl) ' No matching record, return to list
                    End If
                Case "U" ' Update
                    CompanyFAQ.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        ' On success the phrase is stored in session and the page redirects to
                        ' ReturnUrl. On failure EditRow has already set FailureMessage, and the
                        ' form is rendered again with the posted values.
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        Page_Terminate(CompanyFAQ.ReturnUrl) ' Return to caller
                    Else
                        CompanyFAQ.EventCancelled = True ' Update failed, show the entered values again
                    End If
            End Select

            ' Render the record
            CompanyFAQ.RowType = 2 ' Edit
            RenderRow()
        End Sub

        ' Load form values (an unticked Show posts nothing)
        Sub LoadFormValues()
            ' Each field reads the value posted under x_ plus its FldVar into both FormValue and
            ' CurrentValue.
            For Each fld As cField In CompanyFAQ.Fields.Values
                fld.FormValue = ObjForm.GetValue("x_" & fld.FldVar)
                fld.CurrentValue = fld.FormValue
            Next
            ' An unticked checkbox posts nothing, so Show falls back to "0"; a ticked box keeps
            ' whatever value was posted.
            If Not ObjForm.HasValue("x_Show") Then CompanyFAQ.Show.CurrentValue = "0"
        End Sub

        ' Validate form: the checks of the client script
        Function ValidateForm() As Boolean
            Dim sFormError As String = ""
            ' Four fields are required. Because of the Trim, a value of only spaces counts as
            ' empty. Each miss adds the EnterRequiredField phrase, " - " and the field caption.
            ' FAQID and Show are not checked.
            For Each fld As cField In New cField() {CompanyFAQ.CompanyID, CompanyFAQ.FAQName_Unused, CompanyFAQ.Sort, CompanyFAQ.ApplicationIDs}
                If ew_Empty(Trim(fld.FormValue)) Then ew_AddMessage(sFormError, Language.Phrase("EnterRequiredField") & " - " & fld.FldCaption)
            Next
            ' Sort must also pass ew_CheckInteger. A value such as "abc" passes the required check
            ' but fails this one, adding Sort's FldErrMsg.
            If Not ew_CheckInteger(CompanyFAQ.Sort.FormValue) Then ew_AddMessage(sFormError, CompanyFAQ.Sort.FldErrMsg)

            ' Call Form Custom Validate event
            Dim sFormCustomError As String = ""
            ' A custom rule that returns False adds its text to the same error list as the
            ' built-in checks.
            If Not Form_CustomValidate(sFormCustomError) Then ew_AddMessage(sFormError, sFormCustomError)
            ' All collected errors go to FailureMessage together; the result is True only when
            ' none were collected.
            FailureMessage = sFormError
            Return sFormError = ""
        End Function

        '
        ' Load row based on key values
        '
        Function LoadRow() As Boolean
            ' Builds the filter from the key, lets Row_Selecting rewrite it by reference, and sets
            ' it as CurrentFilter before SQL is read; only the first row is loaded. In debug mode
            ' an exception is rethrown; otherwise it yields False with no message. The Finally
            ' closes the temp reader on every path.
            Dim sFilter As String = CompanyFAQ.KeyFilter
            CompanyFAQ.Row_Selecting(sFilter)
            CompanyFAQ.CurrentFilter = sFilter
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(CompanyFAQ.SQL)
                If Not dr.Read() Then Return False
                LoadRowValues(dr)
                Return True
            Catch
                If ewDebug Then Throw
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' Row_Selected may change the row before values are copied. Show is normalised to "1"
            ' or "0" through ew_ConvertToBool, matching the "0" LoadFormValues uses for an
            ' unticked box.
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            CompanyFAQ.Row_Selected(row)
            CompanyFAQ.FAQID.DbValue = row("FAQID")
            CompanyFAQ.CompanyID.DbValue = row("CompanyID")
            CompanyFAQ.FAQName_Unused.DbValue = row("FAQName_Unused")
            CompanyFAQ.Sort.DbValue = row("Sort")
            CompanyFAQ.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            CompanyFAQ.ApplicationIDs.DbValue = row("ApplicationIDs")
        End Sub

        ' Render row values for editing; the select and the checkbox list take lookup rows
        ' (key, display)
        Sub RenderRow()
            ' Lookup fields get the rows of their source table as EditValue, read through the temp
            ' reader. Text fields get HTML-encoded current values. FAQID and Show receive no
            ' EditValue here.
            CompanyFAQ.Row_Rendering()

            ' CompanyID
            sSqlWrk = "SELECT [CompanyID], [Name_Unused] FROM [dbo].[Company]"
            ' Each GetTempDataReader is paired with CloseTempDataReader before the next query
            ' opens one. The Company query has no filter or ordering, so every company is listed
            ' in the order the database returns them.
            drWrk = Conn.GetTempDataReader(sSqlWrk)
            CompanyFAQ.CompanyID.EditValue = Conn.GetRows(drWrk)
            Conn.CloseTempDataReader()

            ' FAQName_Unused
            CompanyFAQ.FAQName_Unused.EditValue = ew_HtmlEncode(CompanyFAQ.FAQName_Unused.CurrentValue)

            ' Sort
            CompanyFAQ.Sort.EditValue = ew_HtmlEncode(CompanyFAQ.Sort.CurrentValue)

            ' ApplicationIDs
            sSqlWrk = "SELECT [ApplicationID], [ApplicationName] FROM [dbo].[Application]"
            ' Same pattern for the application list, which feeds ApplicationIDs.
            drWrk = Conn.GetTempDataReader(sSqlWrk)
            CompanyFAQ.ApplicationIDs.EditValue = Conn.GetRows(drWrk)
            Conn.CloseTempDataReader()

            CompanyFAQ.Row_Rendered()
        End Sub

        '
        ' Update record based on key values
        '
        Function EditRow() As Boolean
            ' Re-reads the stored row by key as rsold and builds rsnew from the current values.
            ' Row_Updating may veto. The update then runs, and Row_Updated fires only on success.
            ' FAQID is used to find the row but is not among the values passed to Update.
            Dim rsold As OrderedDictionary
            CompanyFAQ.CurrentFilter = CompanyFAQ.KeyFilter
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(CompanyFAQ.SQL)
                ' A key that matches nothing fails with the NoRecord phrase. The Finally still
                ' closes the reader. This Try has no Catch, so a read error reaches the caller.
                If Not dr.Read() Then
                    FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                    Return False
                End If
                rsold = Conn.GetRow(dr)
            Finally
                Conn.CloseTempDataReader()
            End Try
            Dim rsnew As New OrderedDictionary
            rsnew("CompanyID") = CompanyFAQ.CompanyID.CurrentValue
            rsnew("FAQName_Unused") = CompanyFAQ.FAQName_Unused.CurrentValue
            rsnew("Sort") = CompanyFAQ.Sort.CurrentValue
            rsnew("Show") = CompanyFAQ.Show.CurrentValue
            rsnew("ApplicationIDs") = CompanyFAQ.ApplicationIDs.CurrentValue

            ' Call Row Updating event
            If Not CompanyFAQ.Row_Updating(rsold, rsnew) Then
                ' A veto uses the table's CancelMessage when one is set, otherwise the
                ' UpdateCancelled phrase. CancelMessage is then cleared so it does not carry into
                ' a later call.
                FailureMessage = IIf(CompanyFAQ.CancelMessage <> "", CompanyFAQ.CancelMessage, Language.Phrase("UpdateCancelled"))
                CompanyFAQ.CancelMessage = ""
                Return False
            End If
            Try
                ' Assigning to the function name sets the return value while letting Row_Updated
                ' run below. An exception is rethrown in debug mode; otherwise it becomes
                ' FailureMessage and False.
                EditRow = CompanyFAQ.Update(rsnew)
            Catch e As Exception
                If ewDebug Then Throw
                FailureMessage = e.Message
                Return False
            End Try

            ' Call Row Updated event
            If EditRow Then CompanyFAQ.Row_Updated(rsold, rsnew)
        End Function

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
            ' Set CustomError and return False to reject the form; ValidateForm adds the text to
            ' its error list.
            Return True
        End Function
    End Class
End Class
