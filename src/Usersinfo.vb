Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Users As cUsers

    '
    ' Table class for Users
    '
    Public Class cUsers
        Inherits cTable

        Public UserID As cField

        ''' <summary>
        ''' Only UserID is registered, yet SqlSelect is SELECT * and GetRow returns every column the
        ''' table has.
        ''' </summary>
        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("Users", "Users")
            UserID = AddField("UserID")
        End Sub

        ''' <summary>
        ''' UserID is the only key, so ViewUrl is "Usersview.aspx?UserID=" plus the URL-encoded
        ''' value.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {UserID}
            End Get
        End Property
    End Class
End Class
