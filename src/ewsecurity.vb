Imports System.Data.SqlClient
Imports System.Web.Security

Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Security: sign-in state in the session, the "remember me" cookie, and the permissions of
    ' the user's level per table ([dbo].[UserLevelPermissions]; the administrator level -1 has all)
    '
    Public Class cAdvancedSecurity
        ''' <summary>
        ''' Permission bits, combined with Or; a stored Permission of 5 (1 + 4) allows list and add
        ''' only.
        ''' </summary>
        Private Const AllowList As Integer = 1
        Private Const AllowView As Integer = 2
        Private Const AllowAdd As Integer = 4
        Private Const AllowEdit As Integer = 8
        Private Const AllowDelete As Integer = 16
        Private Const AdminUserLevelID As Integer = -1

        ''' <summary>
        ''' Bitmask behind the Can* properties. It is 0, denying everything, until
        ''' LoadCurrentUserLevel runs, and each call replaces it, so it holds one table's rights at
        ''' a time.
        ''' </summary>
        Private CurrentUserLevel As Integer = 0
        Public CurrentUserID As Object

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        ''' <summary>
        ''' Each key gets EW_PROJECT_NAME and an underscore in front, so "Status" is stored as
        ''' EW_PROJECT_NAME &amp; "_Status".
        ''' </summary>
        Private Shared Property SessionValue(ByVal name As String) As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & name)
            End Get
            Set(value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & name) = value
            End Set
        End Property

        Public Function IsLoggedIn() As Boolean
            ' Only LoginUser writes "login", so this holds after ValidateUser or AutoLogin has
            ' succeeded in the session.
            Return ew_SameStr(SessionValue("Status"), "login")
        End Function

        ' URL to return to after signing in
        Public Sub SaveLastUrl()
            SessionValue("LastUrl") = HttpContext.Current.Request.RawUrl
        End Sub

        Public ReadOnly Property LastUrl() As String
            Get
                ' A missing session value converts to an empty string, which the login page takes
                ' as no saved URL.
                Return Convert.ToString(SessionValue("LastUrl"))
            End Get
        End Property

        ' Row of a user, by user name
        Private Shared Function LoadUser(ByVal username As String) As OrderedDictionary
            ' The user name is bound as a parameter, and only the first matching row is read.
            ' Returning inside Using still disposes the reader.
            Dim cmd As New SqlCommand("SELECT [UserID], [UserName], [Password], [UserLevelID] FROM [dbo].[Users] WHERE [UserName] = @UserName", Conn.Conn)
            cmd.Parameters.AddWithValue("@UserName", username)
            Using dr As SqlDataReader = cmd.ExecuteReader()
                If dr.Read() Then Return Conn.GetRow(dr)
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Stores the four session values that IsLoggedIn, LoadCurrentUserLevel and LoadUserID read
        ''' back.
        ''' </summary>
        Private Sub LoginUser(ByVal row As OrderedDictionary)
            SessionValue("Status") = "login"
            SessionValue("UserID") = row("UserID")
            SessionValue("UserName") = row("UserName")
            SessionValue("UserLevelID") = row("UserLevelID")
        End Sub

        ' Check a user name and password; with autologin, leave the cookie that AutoLogin reads
        Public Function ValidateUser(ByVal username As String, ByVal password As String, ByVal autologin As Boolean) As Boolean
            Dim row As OrderedDictionary = LoadUser(username)
            ' Fails for an unknown user, for a password that differs as a string from the stored
            ' one, or for an empty password even when the stored one is empty too.
            If row Is Nothing OrElse Convert.ToString(row("Password")) <> password OrElse password = "" Then Return False
            LoginUser(row)
            If autologin Then
                ' Persistent ticket for the user name, valid 365 days from now; AutoLogin reads
                ' only its name and expiry.
                Dim ticket As New FormsAuthenticationTicket(1, username, DateTime.Now, DateTime.Now.AddDays(365), True, "")
                Dim cookie As New HttpCookie(EW_PROJECT_NAME, FormsAuthentication.Encrypt(ticket))
                ' Expires makes the browser keep the cookie as long as the ticket lasts, and
                ' HttpOnly hides it from client script.
                cookie.Expires = ticket.Expiration
                cookie.HttpOnly = True
                HttpContext.Current.Response.Cookies.Add(cookie)
            End If
            Return True
        End Function

        ' Sign in with the "remember me" cookie
        Public Sub AutoLogin()
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(EW_PROJECT_NAME)
            If cookie Is Nothing OrElse cookie.Value = "" Then Return
            Dim ticket As FormsAuthenticationTicket = Nothing
            Try
                ' A value that cannot be decrypted either throws, which is swallowed here, or
                ' gives Nothing; both cases stop at the next check.
                ticket = FormsAuthentication.Decrypt(cookie.Value)
            Catch
            End Try
            If ticket Is Nothing OrElse ticket.Expired Then Return
            ' The user is reloaded by name without a password, so the session gets the current
            ' [dbo].[Users] row; a user removed since then stays signed out.
            Dim row As OrderedDictionary = LoadUser(ticket.Name)
            If row IsNot Nothing Then LoginUser(row)
        End Sub

        ' Permissions of the user's level on a table
        Public Sub LoadCurrentUserLevel(ByVal table As String)
            ' Cleared first so that a signed-out user, or a query that throws below, keeps no
            ' rights from an earlier table.
            CurrentUserLevel = 0
            If Not IsLoggedIn() Then Return
            Dim levelID As Integer = ew_ConvertToInt(SessionValue("UserLevelID"))
            If levelID = AdminUserLevelID Then
                CurrentUserLevel = AllowList Or AllowView Or AllowAdd Or AllowEdit Or AllowDelete
                Return
            End If
            Dim cmd As New SqlCommand("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @UserLevelID AND [TableName] = @TableName", Conn.Conn)
            cmd.Parameters.AddWithValue("@UserLevelID", levelID)
            cmd.Parameters.AddWithValue("@TableName", table)
            ' Level and table name must both match; the Permission read is the bitmask, so 6 gives
            ' CanView and CanAdd only.
            CurrentUserLevel = ew_ConvertToInt(cmd.ExecuteScalar())
        End Sub

        Public ReadOnly Property CanList() As Boolean
            Get
                Return (CurrentUserLevel And AllowList) <> 0
            End Get
        End Property

        Public ReadOnly Property CanView() As Boolean
            Get
                Return (CurrentUserLevel And AllowView) <> 0
            End Get
        End Property

        Public ReadOnly Property CanAdd() As Boolean
            Get
                Return (CurrentUserLevel And AllowAdd) <> 0
            End Get
        End Property

        Public ReadOnly Property CanEdit() As Boolean
            Get
                Return (CurrentUserLevel And AllowEdit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return (CurrentUserLevel And AllowDelete) <> 0
            End Get
        End Property

        Public Sub LoadUserID()
            CurrentUserID = SessionValue("UserID")
        End Sub

        ' Security events
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
    End Class
End Class
