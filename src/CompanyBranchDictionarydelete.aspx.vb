Imports System.Data.SqlClient

Partial Public Class CompanyBranchDictionarydelete
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the page object for the current request; Page_Unload disposes it only if Page_Load
    ''' created it.
    ''' </summary>
    Public CompanyBranchDictionary_delete As cCompanyBranchDictionary_delete

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Construction attaches the shared table, connection and Language. Page_Init may redirect
        ' and end the request before buffering and the header are set and before Page_Main runs.
        CompanyBranchDictionary_delete = New cCompanyBranchDictionary_delete(Me)
        CurrentPage = CompanyBranchDictionary_delete
        CompanyBranchDictionary_delete.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        CompanyBranchDictionary_delete.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, which closes the connection and table
        ' without a redirect.
        If Not CompanyBranchDictionary_delete Is Nothing Then CompanyBranchDictionary_delete.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cCompanyBranchDictionary_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Page Message
        Public Property Message() As String
            Get
                ' Messages live in session keys shared with the other pages, so a message set
                ' before a redirect, as Page_Main does with DeleteSuccess, is shown by the next
                ' page.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter passes the stored text and the new value to ew_AddMessage and saves
                ' the result, rather than assigning v directly.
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
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMsg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMsg
            End Set
        End Property

        ' Show message
        Sub ShowMessage()
            ' Each message kind passes through Message_Showing, is written only when non-empty,
            ' and is then removed from session so it is shown once.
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
            Dim sHtml As String = FailureMessage
            Message_Showing(sHtml, "failure")
            If ew_NotEmpty(sHtml) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sHtml & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public PageHeader As String = ""
        Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header exists, display
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""
        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer exists, display
        End Sub

        ''' <summary>
        ''' Set by LoadRecordset, where -1 means the count is unknown.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecCnt As Integer

        ''' <summary>
        ''' Keys of the chosen records, as returned by GetRecordKeys at the start of Page_Main.
        ''' </summary>
        Public RecKeys As ArrayList
        Public Recordset As SqlDataReader

        ' Get main table
        Public Property CompanyBranchDictionary() As cCompanyBranchDictionary
            Get
                ' The table object lives on the outer page and is shared with any other code that
                ' reaches it through ParentPage.
                Return ParentPage.CompanyBranchDictionary
            End Get
            Set(ByVal v As cCompanyBranchDictionary)
                ParentPage.CompanyBranchDictionary = v
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "delete" ' Page ID
            m_PageObjName = "CompanyBranchDictionary_delete" ' Page object name
            m_PageObjTypeName = "cCompanyBranchDictionary_delete" ' Page object type name
            ' Language is created before the table, and each shared object is created only when
            ' the outer page has none yet.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyBranchDictionary Is Nothing Then CompanyBranchDictionary = New cCompanyBranchDictionary(Me)
            m_TableName = "CompanyBranchDictionary"
            m_Table = CompanyBranchDictionary
            CurrentTable = CompanyBranchDictionary
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin is tried once. A user who is still not logged in has the URL saved and is
            ' redirected to login.aspx, which ends the request.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Table permissions are loaded between the two hooks, and the login check is repeated
            ' after them.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Without delete permission the user is sent back to the list page.
            If Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("CompanyBranchDictionarylist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, before the outer page's
            ' Page_Loading hook and this page's Page_Load hook run.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' The hooks run first, and Page_Redirecting may change or clear the URL. The
            ' connection and table are disposed whether or not a redirect follows.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            CompanyBranchDictionary.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clearing the buffered response drops earlier output before Response.Redirect
                ' sends the redirect and ends the request.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        ' 
        '  Page Main
        ' 
        Sub Page_Main()
            ' The key filter decides which rows are affected. An empty filter means no record was
            ' chosen, so the user goes back to the list and the request ends there.
            RecKeys = CompanyBranchDictionary.GetRecordKeys() ' Load record keys
            Dim sKey As String = CompanyBranchDictionary.GetKeyFilter()
            If ew_Empty(sKey) Then
                Page_Terminate("CompanyBranchDictionarylist.aspx") ' No key specified, return to list
            End If
            ' CurrentFilter is also what LoadRecordset passes to Recordset_Selecting.
            CompanyBranchDictionary.CurrentFilter = sKey
            ' The action is read from POST data only; a GET request, or a post without a_delete,
            ' just gets action "I".
            If ew_Post("a_delete") <> "" Then
                CompanyBranchDictionary.CurrentAction = ew_Post("a_delete") ' Get action
            Else
                CompanyBranchDictionary.CurrentAction = "I" ' Display record
            End If
            Select Case CompanyBranchDictionary.CurrentAction
                ' Only "D" deletes, and SendEmail is set before DeleteRows runs. On success the
                ' DeleteSuccess message is saved in session and the user is sent to ReturnUrl; on
                ' failure the FailureMessage from DeleteRows remains for ShowMessage.
                Case "D" ' Delete
                    CompanyBranchDictionary.SendEmail = True ' Send email on delete success
                    If DeleteRows() Then ' Delete rows
                        SuccessMessage = Language.Phrase("DeleteSuccess") ' Set up success message
                        Page_Terminate(CompanyBranchDictionary.ReturnUrl) ' Return to caller
                    End If
            End Select
        End Sub

        ' Load recordset
        Public Function LoadRecordset() As SqlDataReader
            CompanyBranchDictionary.Recordset_Selecting(CompanyBranchDictionary.CurrentFilter)
            Dim sSql As String = CompanyBranchDictionary.ListSQL
            ' A value of -1 marks the count as unknown, and it stays -1 if the count query throws.
            TotalRecs = -1
            Try
                Dim sCnt As String = CompanyBranchDictionary.SelectCountSQL
                If ewDebug Then ew_SetDebugMsg(sCnt)
                TotalRecs = Conn.ExecuteScalar(sCnt)
            Catch
                TotalRecs = -1
            End Try
            ' The list query runs even when counting failed.
            Dim dr As SqlDataReader = Conn.GetDataReader(sSql)

            ' Count records if the count query failed
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                While dr.Read()
                    TotalRecs += 1
                End While
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If
            ' Recordset_Selected receives the same reader that is returned.
            CompanyBranchDictionary.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves the field values as they were.
            If dr Is Nothing Then Exit Sub
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected sees the row dictionary before its values are copied into each field's
            ' DbValue, looked up by FldName.
            CompanyBranchDictionary.Row_Selected(row)
            For Each fld As cField In CompanyBranchDictionary.Fields.Values
                fld.DbValue = row.Item(fld.FldName)
            Next
        End Sub

        ' Render row values based on field settings
        Public Sub RenderRow()
            CompanyBranchDictionary.Row_Rendering()
            ' ViewValue is set only for view rows. The four data fields are shown as stored, the
            ' user IDs as full names through ew_UserFullName, and the two dates through
            ' ew_FormatDateTime.
            If CompanyBranchDictionary.RowType = 1 Then  ' View row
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
            If CompanyBranchDictionary.RowType <> 6 Then CompanyBranchDictionary.Row_Rendered()
        End Sub

        '
        ' Delete records based on current filter
        '
        Function DeleteRows() As Boolean
            Dim dr As SqlDataReader = Nothing
            Dim rsold As ArrayList
            ' DeleteRows is both the result and the running verdict of the Row_Deleting loop
            ' below.
            DeleteRows = True
            Try
                ' The rows to delete are read with the table's SQL before any transaction is
                ' opened.
                dr = Conn.GetDataReader(CompanyBranchDictionary.SQL)
                ' A Nothing reader returns False without setting a message, while an empty result
                ' sets the NoRecord message.
                If dr Is Nothing Then
                    Return False
                ElseIf Not dr.HasRows Then
                    FailureMessage = Language.Phrase("NoRecord") ' No record found
                    dr.Close()
                    dr.Dispose()
                    Return False
                End If
            Catch e As Exception
                ' In debug mode the exception propagates; otherwise its text becomes the failure
                ' message.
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
            Conn.BeginTrans()

            ' Call row deleting event
            For Each row As OrderedDictionary In rsold
                DeleteRows = CompanyBranchDictionary.Row_Deleting(row)
                If Not DeleteRows Then Exit For
            Next
            If DeleteRows Then
                For Each row As OrderedDictionary In rsold
                    ' Each delete runs inside the transaction. For example, if the third of three
                    ' deletes throws, the rollback also undoes the first two, and False is
                    ' returned.
                    Try
                        CompanyBranchDictionary.Delete(row)
                    Catch e As Exception
                        If ewDebug Then Throw
                        Conn.RollbackTrans() ' Rollback changes
                        FailureMessage = e.Message
                        Return False
                    End Try
                Next
            ElseIf ew_NotEmpty(CompanyBranchDictionary.CancelMessage) Then
                FailureMessage = CompanyBranchDictionary.CancelMessage
                CompanyBranchDictionary.CancelMessage = ""
            Else
                FailureMessage = Language.Phrase("DeleteCancelled")
            End If
            If DeleteRows Then
                ' Row_Deleted is called for each row only after the commit, while a cancelled
                ' delete is rolled back instead.
                Conn.CommitTrans() ' Commit the changes
                For Each row As OrderedDictionary In rsold
                    CompanyBranchDictionary.Row_Deleted(row)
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
