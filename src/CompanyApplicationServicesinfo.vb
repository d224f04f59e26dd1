Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Shared table object for CompanyApplicationServices, held on the outer page.
    ''' </summary>
    Public CompanyApplicationServices As cCompanyApplicationServices

    '
    ' Table class for CompanyApplicationServices
    '
    Public Class cCompanyApplicationServices
        Inherits cTable

        ''' <summary>
        ''' Only ComAppServ_ID is declared as a field for this table.
        ''' </summary>
        Public ComAppServ_ID As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyApplicationServices", "CompanyApplicationServices")
            ComAppServ_ID = AddField("ComAppServ_ID")
        End Sub

        ''' <summary>
        ''' The key is that same single field, which is also the class's only field.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {ComAppServ_ID}
            End Get
        End Property
    End Class
End Class
