''' <summary>
''' Handles the sign-in form: Page_Load creates a clogin_page, makes it the current page, sends the
''' header and calls Page_Main, and Page_Unload disposes the shared connection. The clogin_page
''' constructor creates Language and Conn only when they are not already set, and always creates a
''' fresh cAdvancedSecurity. Page_Main does nothing unless the request is a POST. It keeps the
''' posted user name and calls ValidateUser, passing any non-empty rememberme value as the autologin
''' flag. On success the buffered response is cleared and redirected to the saved LastUrl, or to
''' ClientContactlist.aspx when there is none; on failure FailureMessage gets the InvalidUidPwd
''' phrase.
''' </summary>
Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    Public login_page As clogin_page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        login_page = New clogin_page(Me)
        CurrentPage = login_page
        Response.Buffer = True
        ew_Header(False)
        login_page.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class clogin_page
        Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage

        Public Username As String = ""
        Public FailureMessage As String = ""

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login_page"
            m_PageObjTypeName = "clogin_page"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If Conn Is Nothing Then Conn = New cConnection()
            Security = New cAdvancedSecurity(Me)
        End Sub

        ' Check the posted user name and password; on success go back to the page asked for
        Sub Page_Main()
            If HttpContext.Current.Request.HttpMethod <> "POST" Then Return
            Username = ew_Post("username")
            If Security.ValidateUser(Username, ew_Post("password"), ew_Post("rememberme") <> "") Then
                Dim sUrl As String = Security.LastUrl
                If sUrl = "" Then sUrl = "ClientContactlist.aspx"
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sUrl)
            Else
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
        End Sub
    End Class
End Class
