' Implements the delete page for UserLanguage records. Page_Load creates the nested page object
' and registers it as CurrentPage. It then runs Page_Init, which handles login, permission checks
' and redirects, writes the header, and calls Page_Main, which builds a key filter from the
' request and, when the posted action is "D", deletes the matching rows inside a transaction.
' Status text is kept in session so it survives the redirect back to the caller, and ShowMessage
' shows it once. Page_Unload disposes the page object, which calls Page_Terminate with no URL and
' so releases the connection and table objects without redirecting.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.Specialized

Partial Public Class UserLanguagedelete
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Page object for the current request; Page_Load assigns it and Page_Unload disposes it.
    ''' </summary>
    Public UserLanguage_delete As cUserLanguage_delete

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Create page object
        UserLanguage_delete = New cUserLanguage_delete(Me)
        ' Page init
        CurrentPage = UserLanguage_delete
        ' CurrentPage is assigned before Page_Init. Page_Init may call Page_Terminate with a URL,
        ' and Response.Redirect ends the response, so the header and Page_Main never run for users
        ' who are not logged in or may not delete.
        UserLanguage_delete.Page_Init()

        ' Page main
        Response.Buffer = True
        ' Write header
        ew_Header(False)
        ' Response.Buffer is set before anything is written, so a later Page_Terminate can still
        ' call Response.Clear and redirect after the header has been output.
        UserLanguage_delete.Page_Main()

    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Guard for a request where Page_Load never created the page object; Dispose runs
        ' Page_Terminate("") to clean up without redirecting.
        If Not UserLanguage_delete Is Nothing Then UserLanguage_delete.Dispose()

    End Sub

    '
    ' Page class
    '
    Public Class cUserLanguage_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList ' Dummy record set (not used)
        ''' <summary>
        ''' RenderRow reuses this reader and the three SQL strings below for each user-name lookup;
        ''' it releases the reader through Conn.CloseTempDataReader, not by closing it directly.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader ' Data reader used for dummy record set
        Private sSqlWrk As String ' SQL used for dummy record set
        Private sWhereWrk As String ' Where used for dummy record set
        Private sFilterWrk As String ' Filter used used for dummy record set
        Dim arwrk() As String ' Analysis result
        Dim alwrk As ArrayList
        Dim odwrk As OrderedDictionary ' Ordered Dictionary variable
        Dim armultiwrk() As String ' Analysis result (multiple fields lookup)

        ' Page Message
        Public Property Message() As String
            Get
                ' The getter returns the raw session value, which is Nothing when no message was
                ' ever stored.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' Assigning does not overwrite. The current session text is read, combined with v
                ' by ew_AddMessage and stored back, so several assignments accumulate until
                ' ShowMessage clears the entry.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMsg, v)
                ew_Session("Travel_System_Centralized_Message") = sMsg
            End Set
        End Property

        ' Page Failure Message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' Same accumulate-and-store pattern under its own session key, so failure text is
                ' shown and cleared separately from the other two kinds.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMsg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMsg
            End Set
        End Property

        ' Page Success Message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' Success text also accumulates separately; Page_Main sets it just before
                ' redirecting, so it is shown on the next page.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMsg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMsg
            End Set
        End Property

        ' Show message
        Sub ShowMessage()
            ' Shows general, success and failure text in that order. Each is passed by reference
            ' through Message_Showing, which could rewrite or blank it, and its session entry is
            ' cleared only after it is written, so each message appears once.
            Dim sErrorMessage As String
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            ' An empty or Nothing message writes nothing and leaves the session entry as it is.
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
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public PageHeader As String = ""
        ''' <summary>
        ''' The header text goes through the Page_DataRendering hook first. That hook is empty here,
        ''' so PageHeader is written unchanged whenever it is not empty.
        ''' </summary>
        Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header exists, display
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""
        ''' <summary>
        ''' Same pattern as the header, with Page_DataRendered as the hook.
        ''' </summary>
        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer exists, display
        End Sub

        ' URL of current Page
        ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append parameters directly.
                ' For example, with the token on and a TableVar of "X", the result is "<current
                ' page>?t=X&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If UserLanguage.UseTokenInUrl Then sUrl &= "t=" & UserLanguage.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        ' -----------------------------------------------------------------
        ' Function IsPageRequest
        ' - return true if Page Request
        Function IsPageRequest() As Boolean
            ' With URL tokens on, the request belongs to this page only if its "t" value equals
            ' TableVar. A non-empty query-string "t" is checked after the form value and so
            ' overrides it. With tokens off, every request counts.
            If UserLanguage.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not objForm Is Nothing Then
                    bPageRequest = (UserLanguage.TableVar = objForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (UserLanguage.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Set by LoadRecordset; -1 means the total could not be found.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecCnt As Integer

        ''' <summary>
        ''' Filled in Page_Main from UserLanguage.GetRecordKeys before the key filter is built.
        ''' </summary>
        Public RecKeys As ArrayList
        Public Recordset As SqlDataReader

        ' Get page instance
        Public ReadOnly Property AspNetPage() As UserLanguagedelete
            Get
                ' Returns the parent page as the concrete page type; Option Strict Off allows the
                ' implicit narrowing from the base type.
                Return m_ParentPage
            End Get
        End Property

        ' Get main table
        Public Property UserLanguage() As cUserLanguage
            Get
                ' The table objects live on the parent page, not on this object, so the
                ' constructor's Nothing checks reuse any instance already stored there.
                Return ParentPage.UserLanguage
            End Get
            Set(ByVal v As cUserLanguage)
                ParentPage.UserLanguage = v
            End Set
        End Property

        ' Get users table
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Initialize page object
            m_ParentPage = APage
            ' Page identity values are set before the Language and table objects are created,
            ' because those constructors receive this object.
            m_Page = Me
            m_PageID = "delete" ' Page ID
            m_PageObjName = "UserLanguage_delete" ' Page object name
            m_PageObjTypeName = "cUserLanguage_delete" ' Page object type name

            ' Initialize other pages
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Table objects are created only if the parent page has none yet.
            If UserLanguage Is Nothing Then UserLanguage = New cUserLanguage(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize main table name
            m_TableName = "UserLanguage"

            ' Save table object reference
            m_Table = UserLanguage
            ' m_Table and CurrentTable both point to the same UserLanguage instance.
            CurrentTable = UserLanguage

            ' Initialize Connection (create later)
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            ' Initialize Page Security object
            Security = New cAdvancedSecurity(Me)

            ' Security
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' AutoLogin is tried first; if the user is still not logged in, the current URL is
            ' saved and the request is sent to the login page.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' User-level permissions for this table are loaded between the two event hooks; the
            ' login check is repeated after they load.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without delete rights is sent to the list page, not the login page.
            If Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("UserLanguagelist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in session, between its own pair of hooks.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' The parent page's Page_Loading runs before this page's own Page_Load hook, which is
            ' empty here.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Sub Dispose() Implements IDisposable.Dispose
            ' Disposal reuses the termination path with an empty URL, so cleanup happens but no
            ' redirect does.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' Page unload event
            Page_Unload()

            ' Global page unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            ' Page_Redirecting receives the URL by reference and could change or blank it; it is
            ' empty here, so the URL passes through unchanged.
            Page_Redirecting(sRedirectUrl)

            ' Close Connection
            Conn.Dispose()
            ' The connection is disposed first, then both table objects, before any redirect.
            UserLanguage.Dispose()
            Users.Dispose()

            ' Go to url if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clear discards the buffered output, including the header, so the redirect
                ' response carries none of it.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        ' 
        '  Page Main
        ' 
        Sub Page_Main()

            ' Load key parameters
            RecKeys = UserLanguage.GetRecordKeys() ' Load record keys
            ' Without a key filter there is nothing to delete, so the request goes back to the
            ' list page.
            Dim sKey As String = UserLanguage.GetKeyFilter()
            If ew_Empty(sKey) Then
                Page_Terminate("UserLanguagelist.aspx") ' No key specified, return to list
            End If
            ' DeleteRows reads UserLanguage.SQL only after this filter has been stored as
            ' CurrentFilter.
            UserLanguage.CurrentFilter = sKey

            ' Process post back form
            If ew_Post("a_delete") <> "" Then
                ' The action comes from the posted a_delete field. A plain GET becomes "I", and
                ' only "D" does anything in the Select below.
                UserLanguage.CurrentAction = ew_Post("a_delete") ' Get action
            Else
                UserLanguage.CurrentAction = "I" ' Display record
            End If
            Select Case UserLanguage.CurrentAction
                Case "D" ' Delete
                    ' SendEmail is set before DeleteRows runs, so it is already true while the
                    ' rows are deleted.
                    UserLanguage.SendEmail = True ' Send email on delete success
                    ' On success the message is stored in session and the user is redirected to
                    ' ReturnUrl. On failure there is no redirect, and the FailureMessage set by
                    ' DeleteRows stays in session for display.
                    If DeleteRows() Then ' Delete rows
                        SuccessMessage = Language.Phrase("DeleteSuccess") ' Set up success message
                        Page_Terminate(UserLanguage.ReturnUrl) ' Return to caller
                    End If
            End Select
        End Sub

        ' Load recordset
        Function LoadRecordset() As SqlDataReader
            Dim dr As SqlDataReader

            ' Load list page SQL
            Dim sSql As String = ""
            ' Recordset_Selecting gets the current filter before ListSQL is read.
            UserLanguage.Recordset_Selecting(UserLanguage.CurrentFilter)
            sSql = UserLanguage.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                ' The total comes from a count query first. Any exception leaves TotalRecs at -1
                ' rather than failing the load.
                Dim sCnt As String = UserLanguage.SelectCountSQL
                If ewDebug Then ew_SetDebugMsg(sCnt)
                TotalRecs = Conn.ExecuteScalar(sCnt)
            Catch
                TotalRecs = -1
            End Try
            dr = Conn.GetDataReader(sSql)

            ' Count records if the count query failed
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                While dr.Read()
                    TotalRecs += 1
                End While
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            UserLanguage.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row values from recordset
        Function LoadRow() As Boolean
            Dim dr As SqlDataReader = Nothing
            ' KeyFilter may be changed by Row_Selecting and then replaces CurrentFilter, so
            ' calling this overwrites the filter set in Page_Main.
            Dim sFilter As String = UserLanguage.KeyFilter
            UserLanguage.Row_Selecting(sFilter)
            UserLanguage.CurrentFilter = sFilter
            Dim sSql As String = UserLanguage.SQL
            Try
                ' Returns False when no row matches, or on any exception unless ewDebug rethrows
                ' it. The Finally block releases the temporary reader on every path.
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read() Then
                    Return False
                Else
                    LoadRowValues(dr) ' Load row values
                End If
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
            ' A null reader is ignored. Otherwise the current row is copied into a dictionary,
            ' Row_Selected sees it, and only then are the field values set from it.
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            UserLanguage.Row_Selected(row)
            UserLanguage.UserLanguageID.DbValue = row.Item("UserLanguageID")
            UserLanguage.CompanyID.DbValue = row.Item("CompanyID")
            UserLanguage.LanguageCode.DbValue = row.Item("LanguageCode")
            UserLanguage.UserID.DbValue = row.Item("UserID")
            UserLanguage.UserID_Add.DbValue = row.Item("UserID_Add")
            UserLanguage.Date_Add.DbValue = row.Item("Date_Add")
            UserLanguage.UserID_Edit.DbValue = row.Item("UserID_Edit")
            UserLanguage.Date_Edit.DbValue = row.Item("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Sub RenderRow()

            ' Call Row_Rendering event
            UserLanguage.Row_Rendering()
            ' Common render codes for all row types
            If UserLanguage.RowType = 1 Then  ' View row

                ' LanguageCode
                UserLanguage.LanguageCode.ViewValue = UserLanguage.LanguageCode.CurrentValue
                UserLanguage.LanguageCode.ViewCustomAttributes = ""

                ' UserID
                If ew_NotEmpty(UserLanguage.UserID.CurrentValue) Then
                    ' Shows the user's FullName in place of the raw ID. For a UserID that
                    ' ew_AdjustSql gives as 7, the query is SELECT [FullName] FROM [dbo].[Users]
                    ' WHERE ([UserID] = 7) ORDER BY [FullName] Asc. If no user matches, the ID
                    ' itself is shown; an empty ID shows DBNull.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    ' sWhereWrk was just reset, so the AND branch is skipped and the WHERE clause
                    ' is only the parenthesised filter.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [FullName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID.ViewValue = UserLanguage.UserID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(UserLanguage.UserID_Add.CurrentValue) Then
                    ' Same lookup for the adding user, with no ORDER BY. Only the first row read
                    ' is used.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID_Add.ViewValue = UserLanguage.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID_Add.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                UserLanguage.Date_Add.ViewValue = UserLanguage.Date_Add.CurrentValue
                ' ViewValue is copied from CurrentValue and then reformatted with
                ' ew_FormatDateTime using format code 11, the same as Date_Edit below.
                UserLanguage.Date_Add.ViewValue = ew_FormatDateTime(UserLanguage.Date_Add.ViewValue, 11)
                UserLanguage.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(UserLanguage.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID_Edit.ViewValue = UserLanguage.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                UserLanguage.Date_Edit.ViewValue = UserLanguage.Date_Edit.CurrentValue
                UserLanguage.Date_Edit.ViewValue = ew_FormatDateTime(UserLanguage.Date_Edit.ViewValue, 11)
                UserLanguage.Date_Edit.ViewCustomAttributes = ""

                ' LanguageCode
                UserLanguage.LanguageCode.LinkCustomAttributes = ""
                ' Only LanguageCode and UserID get their link, href and tooltip values reset.
                UserLanguage.LanguageCode.HrefValue = ""
                UserLanguage.LanguageCode.TooltipValue = ""

                ' UserID
                UserLanguage.UserID.LinkCustomAttributes = ""
                UserLanguage.UserID.HrefValue = ""
                UserLanguage.UserID.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If UserLanguage.RowType <> 6 Then ' Not aggregate init row
                ' Row_Rendered fires for every row type except 6, while the field values above are
                ' set only for row type 1.
                UserLanguage.Row_Rendered()
            End If
        End Sub

        '
        ' Delete records based on current filter
        '
        Function DeleteRows() As Boolean
            Dim sWrkFilter As String = ""
            Dim sThisKey As String
            Dim dr As SqlDataReader = Nothing
            Dim rsold As ArrayList
            ' The function name acts as the running result: it starts True, and each later stage
            ' reads it and may set it to False.
            DeleteRows = True
            Try
                Dim sSql As String = UserLanguage.SQL
                dr = Conn.GetDataReader(sSql)
                ' A null reader returns False with no failure message. An empty result sets the
                ' "NoRecord" phrase.
                If dr Is Nothing Then
                    Return False
                ElseIf Not dr.HasRows Then
                    FailureMessage = Language.Phrase("NoRecord") ' No record found
                    dr.Close()
                    dr.Dispose()
                    Return False
                End If
            Catch e As Exception
                If ewDebug Then Throw
                FailureMessage = e.Message
                Return False
            End Try

            ' Check delete permission
            If Not Security.CanDelete Then
                FailureMessage = Language.Phrase("NoDeletePermission") ' No delete permission
                Return False
            End If

            ' Clone old rows
            rsold = Conn.GetRows(dr)
            dr.Close()
            dr.Dispose()

            ' After this point, every path commits or rolls back, except when ewDebug rethrows an
            ' exception from Delete.
            Conn.BeginTrans()

            ' Call row deleting event
            If DeleteRows Then
                For Each row As OrderedDictionary In rsold
                    ' Row_Deleting is asked about each row before any row is deleted. The first
                    ' False stops the loop, and nothing is deleted.
                    DeleteRows = UserLanguage.Row_Deleting(row)
                    If Not DeleteRows Then Exit For
                Next
            End If
            If DeleteRows Then
                sWrkFilter = ""
                For Each row As OrderedDictionary In rsold
                    ' sThisKey is reset for each row and holds a single ID. sWrkFilter collects
                    ' the deleted IDs, so IDs 4 and 9 give "4, 9".
                    sThisKey = ""
                    If ew_NotEmpty(sThisKey) Then sThisKey &= ","
                    sThisKey &= Convert.ToString(row.Item("UserLanguageID"))
                    Try
                        UserLanguage.Delete(row)
                    Catch e As Exception
                        If ewDebug Then Throw
                        ' If one delete fails, the whole transaction is rolled back and the
                        ' exception text becomes the failure message.
                        Conn.RollbackTrans() ' Rollback changes
                        FailureMessage = e.Message
                        Return False
                    End Try
                    If ew_NotEmpty(sWrkFilter) Then sWrkFilter &= ", "
                    sWrkFilter &= sThisKey
                Next
            Else

                ' Set up error message
                If ew_NotEmpty(UserLanguage.CancelMessage) Then
                    ' The handler's cancel message takes precedence and is cleared after use;
                    ' otherwise the "DeleteCancelled" phrase is shown.
                    FailureMessage = UserLanguage.CancelMessage
                    UserLanguage.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("DeleteCancelled")
                End If
            End If
            If DeleteRows Then
                ' Row_Deleted fires only after the commit, so it runs only when every row was
                ' deleted.
                Conn.CommitTrans() ' Commit the changes
                ' Call row deleted event
                For Each row As OrderedDictionary In rsold
                    UserLanguage.Row_Deleted(row)
                Next
            Else
                Conn.RollbackTrans() ' Rollback changes
            End If
            Return DeleteRows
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
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub
    End Class
End Class
