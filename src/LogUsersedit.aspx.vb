Imports System.Data.SqlClient

Public Class LogUsersedit
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Created in each Page_Load and disposed in Page_Unload; the Nothing check there covers a
    ''' constructor that threw.
    ''' </summary>
    Public LogUsers_edit As cLogUsers_edit

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        LogUsers_edit = New cLogUsers_edit(Me)
        ' CurrentPage is set before Page_Init, whose security checks may redirect and end the
        ' request before ew_Header and Page_Main run.
        CurrentPage = LogUsers_edit
        LogUsers_edit.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        LogUsers_edit.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposal is termination with no URL: the hooks run and the connection and table object
        ' are disposed, without a redirect.
        If LogUsers_edit IsNot Nothing Then LogUsers_edit.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cLogUsers_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Message
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(value As String)
                ' Assigning combines rather than overwrites. The stored text and the new value go
                ' through ew_AddMessage, and msg is written back, starting from an empty string
                ' when the key is missing.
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
                ' EditRow and Page_Main add their failure texts through this setter.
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
            ' may change it. A session key is cleared only when its text is written.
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
            Dim sHeader As String = PageHeader
            ' Page_DataRendering may rewrite the header by reference; an empty result writes
            ' nothing.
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

        ' Table object (LogUsers)
        Public Property LogUsers() As cLogUsers
            Get
                ' Held on the parent page, so the parent and this object share one instance; the
                ' constructor creates it only when missing.
                Return ParentPage.LogUsers
            End Get
            Set(value As cLogUsers)
                ParentPage.LogUsers = value
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Sets the page identity and creates the language and table objects only when missing.
            ' It makes LogUsers the current table and opens a connection if none exists. Security
            ' and form reading wait for Page_Init.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "LogUsers_edit"
            m_PageObjTypeName = "cLogUsers_edit"

            ' Language and table objects
            If Language Is Nothing Then Language = New cLanguage(Me)
            If LogUsers Is Nothing Then LogUsers = New cLogUsers(Me)

            m_TableName = "LogUsers"
            m_Table = LogUsers
            CurrentTable = LogUsers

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
            ' Edit permission is required; a logged-in user without it is sent to the log list.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("LogUserslist.aspx")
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
            ' table object are disposed next. Only a non-empty URL triggers Clear and Redirect,
            ' and Redirect ends the response, so the caller does not continue.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()
            LogUsers.Dispose()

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
            If ew_Get("Id") <> "" Then LogUsers.Id.QueryStringValue = ew_Get("Id")

            ' Process form if post back
            If ObjForm.GetValue("a_edit") <> "" Then
                ' A non-empty a_edit marks a post back and carries the action code. LoadFormValues
                ' then replaces every field's value, Id included, with the posted one. No
                ' validation step runs before the update here.
                LogUsers.CurrentAction = ObjForm.GetValue("a_edit") ' Get action code
                LoadFormValues() ' Get form values
            Else
                LogUsers.CurrentAction = "I" ' Default action is display
            End If

            ' Check if valid key
            If ew_Empty(LogUsers.Id.CurrentValue) Then Page_Terminate(LogUsers.ReturnUrl) ' Invalid key, return to list
            Select Case LogUsers.CurrentAction
                Case "I" ' Get a record to display
                    If Not LoadRow() Then ' Load record based on key
                        ' LoadRow stores no text of its own, so this phrase is the only message
                        ' added for a missing or failed load.
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate(LogUsers.ReturnUrl) ' No matching record, return to list
                    End If
                Case "U" ' Update
                    LogUsers.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        ' On success the phrase is stored in session and the page redirects to
                        ' ReturnUrl. On failure EditRow has set FailureMessage, and the form is
                        ' rendered again with the posted values.
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        Page_Terminate(LogUsers.ReturnUrl) ' Return to caller
                    Else
                        LogUsers.EventCancelled = True ' Update failed, show the entered values again
                    End If
            End Select

            ' Render the record
            LogUsers.RowType = 2 ' Edit
            RenderRow()
        End Sub

        ' Load form values
        Sub LoadFormValues()
            ' Every field takes the value posted under x_ plus its FldVar as both FormValue and
            ' CurrentValue. A field absent from the post gets whatever ObjForm.GetValue returns
            ' for an unknown name.
            For Each fld As cField In LogUsers.Fields.Values
                fld.FormValue = ObjForm.GetValue("x_" & fld.FldVar)
                fld.CurrentValue = fld.FormValue
            Next
        End Sub

        '
        ' Load row based on key values
        '
        Function LoadRow() As Boolean
            ' Builds the filter from the key, lets Row_Selecting rewrite it by reference, and sets
            ' it as CurrentFilter before SQL is read; only the first row is loaded. In debug mode
            ' an exception is rethrown; otherwise it yields False. The Finally closes the reader
            ' on every path.
            Dim sFilter As String = LogUsers.KeyFilter
            LogUsers.Row_Selecting(sFilter)
            LogUsers.CurrentFilter = sFilter
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(LogUsers.SQL)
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
            ' Row_Selected sees the row first and may change it. The columns Table and Field are
            ' read into zTable and zField.
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            LogUsers.Row_Selected(row)
            LogUsers.Id.DbValue = row("Id")
            LogUsers.DateTime.DbValue = row("DateTime")
            LogUsers.Script.DbValue = row("Script")
            LogUsers.User.DbValue = row("User")
            LogUsers.Action.DbValue = row("Action")
            LogUsers.zTable.DbValue = row("Table")
            LogUsers.zField.DbValue = row("Field")
            LogUsers.KeyValue.DbValue = row("KeyValue")
            LogUsers.OldValue.DbValue = row("OldValue")
            LogUsers.NewValue.DbValue = row("NewValue")
        End Sub

        ' Render row values for editing (Id is shown as it is)
        Sub RenderRow()
            ' Every field first gets its HTML-encoded current value. DateTime's value is then
            ' replaced by the text from ew_FormatDateTime with format 9, encoded the same way.
            LogUsers.Row_Rendering()
            For Each fld As cField In LogUsers.Fields.Values
                fld.EditValue = ew_HtmlEncode(fld.CurrentValue)
            Next
            LogUsers.DateTime.EditValue = ew_HtmlEncode(ew_FormatDateTime(LogUsers.DateTime.CurrentValue, 9))
            LogUsers.Row_Rendered()
        End Sub

        '
        ' Update record based on key values
        '
        Function EditRow() As Boolean
            ' Re-reads the stored row by key as rsold and builds rsnew from the current values.
            ' Row_Updating may veto. The update then runs, and Row_Updated fires only on success.
            ' A key that matches nothing fails with the NoRecord phrase; the Try has no Catch, so
            ' a read error reaches the caller.
            Dim rsold As OrderedDictionary
            LogUsers.CurrentFilter = LogUsers.KeyFilter
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(LogUsers.SQL)
                If Not dr.Read() Then
                    FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                    Return False
                End If
                rsold = Conn.GetRow(dr)
            Finally
                Conn.CloseTempDataReader()
            End Try
            Dim rsnew As New OrderedDictionary
            rsnew("DateTime") = LogUsers.DateTime.CurrentValue
            ' DateTime becomes a Date only when IsDate accepts the text; text it rejects, such as
            ' "abc", goes to Update unchanged.
            If IsDate(rsnew("DateTime")) Then rsnew("DateTime") = CDate(rsnew("DateTime"))
            rsnew("Script") = LogUsers.Script.CurrentValue
            rsnew("User") = LogUsers.User.CurrentValue
            rsnew("Action") = LogUsers.Action.CurrentValue
            ' The column names Table and Field are filled from zTable and zField. Id is not in
            ' rsnew, so it locates the row but is not passed to Update.
            rsnew("Table") = LogUsers.zTable.CurrentValue
            rsnew("Field") = LogUsers.zField.CurrentValue
            rsnew("KeyValue") = LogUsers.KeyValue.CurrentValue
            rsnew("OldValue") = LogUsers.OldValue.CurrentValue
            rsnew("NewValue") = LogUsers.NewValue.CurrentValue

            ' Call Row Updating event
            If Not LogUsers.Row_Updating(rsold, rsnew) Then
                ' A veto uses the table's CancelMessage when one is set, otherwise the
                ' UpdateCancelled phrase, and clears CancelMessage so it does not carry into a
                ' later call.
                FailureMessage = IIf(LogUsers.CancelMessage <> "", LogUsers.CancelMessage, Language.Phrase("UpdateCancelled"))
                LogUsers.CancelMessage = ""
                Return False
            End If
            Try
                ' Assigning to the function name sets the result while letting Row_Updated run
                ' below. An exception is rethrown in debug mode; otherwise it becomes
                ' FailureMessage and False.
                EditRow = LogUsers.Update(rsnew)
            Catch e As Exception
                If ewDebug Then Throw
                FailureMessage = e.Message
                Return False
            End Try

            ' Call Row Updated event
            If EditRow Then LogUsers.Row_Updated(rsold, rsnew)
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

    End Class
End Class
