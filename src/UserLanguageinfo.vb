Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public UserLanguage As cUserLanguage

    '
    ' Table class for UserLanguage
    '
    Public Class cUserLanguage
        Inherits cTable

        ''' <summary>
        ''' Each field maps to the column of the same name, so FldExpression is the name in
        ''' brackets, such as [CompanyID].
        ''' </summary>
        Public UserLanguageID, CompanyID, LanguageCode, UserID, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            ' The table var and the table name are the same, so ListUrl is UserLanguagelist.aspx
            ' and the SQL reads [dbo].[UserLanguage].
            MyBase.New("UserLanguage", "UserLanguage")
            UserLanguageID = AddField("UserLanguageID")
            CompanyID = AddField("CompanyID")
            LanguageCode = AddField("LanguageCode")
            UserID = AddField("UserID")
            UserID_Add = AddField("UserID_Add")
            Date_Add = AddField("Date_Add")
            UserID_Edit = AddField("UserID_Edit")
            Date_Edit = AddField("Date_Edit")
        End Sub

        ''' <summary>
        ''' UserLanguageID is the only key, so GetRecordKeys keeps each posted key_m value whole and
        ''' does not split it on commas.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {UserLanguageID}
            End Get
        End Property
    End Class
End Class
