''' <summary>
''' Serves the form that adds one AgentsDictionary row. The outer page's Page_Load builds the inner
''' cAgentsDictionary_add object, runs its security checks in Page_Init and then runs Page_Main, and
''' Page_Unload disposes the object. Page_Main reads the posted a_add action, copies the x_ form
''' values into the table's fields and validates them. For action "A" it inserts the row through
''' AddRow and redirects to the table's ReturnUrl. Messages travel between requests in session keys
''' shared with the other pages. The table object, connection and Language are kept on the outer
''' page and are created only when missing.
''' </summary>
Public Class AgentsDictionaryadd
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the page object for the current request; Page_Unload disposes it only when Page_Load
    ''' got far enough to create it.
    ''' </summary>
    Public AgentsDictionary_add As cAgentsDictionary_add

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The order matters: the constructor attaches the shared table, connection and Language,
        ' and Page_Init may redirect to the login or list page and end the request. Only after
        ' that is buffering set, the header written and Page_Main run.
        AgentsDictionary_add = New cAgentsDictionary_add(Me)
        CurrentPage = AgentsDictionary_add
        AgentsDictionary_add.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        AgentsDictionary_add.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, which closes the connection and table
        ' without redirecting.
        If AgentsDictionary_add IsNot Nothing Then AgentsDictionary_add.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cAgentsDictionary_add
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Message
        Public Property Message() As String
            Get
                ' Reads straight from session, so a message set on an earlier request, for example
                ' just before a redirect, is still returned here until ShowMessage clears it.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(value As String)
                ' The setter does not assign value directly: it hands the stored text and the new
                ' value to ew_AddMessage and saves what comes back in msg under the same key.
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
            ' Each of the three message kinds passes through Message_Showing, which may change the
            ' text. Each is written only when non-empty and is then cleared from session, so it
            ' appears once.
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
                ' Example: with UseTokenInUrl on and TableVar "AgentsDictionary", the result is
                ' the current page followed by "?t=AgentsDictionary&", ready for more parameters;
                ' without the token it ends in "?".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If AgentsDictionary.UseTokenInUrl Then sUrl &= "t=" & AgentsDictionary.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' Page_DataRendering gets the header by reference and may change or blank it before it
            ' is written; the footer below works the same way through Page_DataRendered.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' Without URL tokens every request counts as one for this page. With them, the posted
            ' form's t is checked first and a non-empty query-string t overrides it. For example,
            ' TableVar "AgentsDictionary" with ?t=Other gives False even when the form value
            ' matched.
            If Not AgentsDictionary.UseTokenInUrl Then Return True
            Dim bPageRequest As Boolean = False
            If ObjForm IsNot Nothing Then bPageRequest = (AgentsDictionary.TableVar = ObjForm.GetValue("t"))
            If ew_Get("t") <> "" Then bPageRequest = (AgentsDictionary.TableVar = ew_Get("t"))
            Return bPageRequest
        End Function

        ' Table object (AgentsDictionary)
        Public Property AgentsDictionary() As cAgentsDictionary
            Get
                ' The table object lives in the outer page's AgentsDictionary field, so this page
                ' class and anything else using ParentPage see the same instance.
                Return ParentPage.AgentsDictionary
            End Get
            Set(value As cAgentsDictionary)
                ParentPage.AgentsDictionary = value
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Language is created before the table because cAgentsDictionary's constructor calls
            ' Language.Phrase. Each shared object is created only when the outer page does not
            ' already hold one.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "AgentsDictionary_add"
            m_PageObjTypeName = "cAgentsDictionary_add"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If AgentsDictionary Is Nothing Then AgentsDictionary = New cAgentsDictionary(Me)
            m_TableName = "AgentsDictionary"
            m_Table = AgentsDictionary
            CurrentTable = AgentsDictionary
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            ' Create form object
            ObjForm = New cFormObj

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin is tried once. A user who is still not logged in has the current URL saved
            ' and is redirected to login.aspx, and Response.Redirect ends the request there.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Table permissions are loaded between the two hook calls, and the login check is
            ' repeated after them.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Users without add permission go back to the list page rather than to the login page.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("AgentsDictionarylist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' The outer page's Page_Loading hook runs before this page's own Page_Load, and both
            ' run only after every security check has passed.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' The hooks run before the URL is final: Page_Redirecting may change or clear
            ' sRedirectUrl. The connection and table are disposed whether or not a redirect
            ' follows.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            AgentsDictionary.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clearing the buffered response drops anything written so far before
                ' Response.Redirect sends the redirect and ends the request.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page main: on a post (a_add=A) check the form and add the row, else show an empty form
        '
        Sub Page_Main()
            ' Any non-empty a_add loads and validates the posted values, but only the value "A"
            ' reaches AddRow below.
            If ObjForm.GetValue("a_add") <> "" Then
                AgentsDictionary.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                LoadFormValues()
                ' Example: a_add=A with LanguageID "abc" fails ew_CheckInteger, so the action
                ' becomes "I". The form is then shown again with the posted values, because
                ' LoadFormValues already copied them into CurrentValue.
                If Not ValidateForm() Then AgentsDictionary.CurrentAction = "I" ' Form error: show the form again
            Else
                AgentsDictionary.CurrentAction = "I" ' Display blank record
            End If
            ' When AddRow fails, its FailureMessage is kept and the same posted values are
            ' rendered again instead of redirecting.
            If AgentsDictionary.CurrentAction = "A" AndAlso AddRow() Then
                ' The success message is stored in session before the redirect so that the page at
                ' ReturnUrl can show it.
                SuccessMessage = Language.Phrase("AddSuccess")
                Page_Terminate(AgentsDictionary.ReturnUrl) ' Return to caller
            End If

            ' Render row
            AgentsDictionary.RowType = 2 ' Add
            AgentsDictionary.ResetAttrs()
            RenderRow()
        End Sub

        ' Load the posted values
        Sub LoadFormValues()
            For Each fld As cField In AgentsDictionary.Fields.Values
                ' Every field, the key AgentID included, is read from the form input named "x_"
                ' plus its FldVar.
                fld.FormValue = ObjForm.GetValue("x_" & fld.FldVar)
                fld.CurrentValue = fld.FormValue
            Next
        End Sub

        ' Render row values for the add form
        Sub RenderRow()
            AgentsDictionary.Row_Rendering()
            For Each fld As cField In AgentsDictionary.Fields.Values
                fld.EditCustomAttributes = ""
                ' Between the Row_Rendering and Row_Rendered hooks, any custom edit attributes are
                ' cleared and each edit value becomes an HTML-encoded copy of CurrentValue.
                fld.EditValue = ew_HtmlEncode(fld.CurrentValue)
            Next
            AgentsDictionary.Row_Rendered()
        End Sub

        ' Check the posted values with the rules of the client script
        Function ValidateForm() As Boolean
            Dim sErrMsg As String = ""
            With AgentsDictionary
                ' Errors are collected rather than returned at the first one. LanguageID must be
                ' non-blank and an integer, and AgentName must be non-blank; AgentID is not
                ' checked here.
                If Trim(.LanguageID.FormValue) = "" Then ew_AddMessage(sErrMsg, Language.Phrase("EnterRequiredField") & " - " & .LanguageID.FldCaption)
                If Not ew_CheckInteger(.LanguageID.FormValue) Then ew_AddMessage(sErrMsg, .LanguageID.FldErrMsg)
                If Trim(.AgentName.FormValue) = "" Then ew_AddMessage(sErrMsg, Language.Phrase("EnterRequiredField") & " - " & .AgentName.FldCaption)
            End With
            Dim sFormCustomError As String = ""
            ' The custom hook's message is added only when the hook returns False.
            If Not Form_CustomValidate(sFormCustomError) Then ew_AddMessage(sErrMsg, sFormCustomError)
            ' FailureMessage is set only when something failed, and the function returns True
            ' exactly when no message was collected.
            If sErrMsg <> "" Then FailureMessage = sErrMsg
            Return sErrMsg = ""
        End Function

        ' Add the row
        Function AddRow() As Boolean
            ' The new row is keyed by column name (FldName) and holds each field's CurrentValue,
            ' so it contains every field, AgentID too.
            Dim rsnew As New OrderedDictionary
            For Each fld As cField In AgentsDictionary.Fields.Values
                rsnew(fld.FldName) = fld.CurrentValue
            Next
            ' Row_Inserting may veto the insert. Its CancelMessage is used once and cleared so it
            ' is not reused on a later insert, and the InsertCancelled phrase is the fallback.
            If Not AgentsDictionary.Row_Inserting(Nothing, rsnew) Then
                FailureMessage = IIf(AgentsDictionary.CancelMessage <> "", AgentsDictionary.CancelMessage, Language.Phrase("InsertCancelled"))
                AgentsDictionary.CancelMessage = ""
                Return False
            End If
            Try
                ' The function name serves as the result variable: Insert's return value becomes
                ' the result, and Row_Inserted runs only when it is True.
                AddRow = AgentsDictionary.Insert(rsnew)
            Catch e As Exception
                ' In debug mode the exception propagates unchanged; otherwise its text becomes the
                ' failure message and False is returned.
                If ewDebug Then Throw
                FailureMessage = e.Message
                Return False
            End Try
            If AddRow Then AgentsDictionary.Row_Inserted(Nothing, rsnew)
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

        ' Message Showing event (type = ""|"success"|"failure")
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event: return False with a message to refuse the form
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Returns True, so only the built-in field checks in ValidateForm can refuse the form.
            Return True
        End Function
    End Class
End Class
