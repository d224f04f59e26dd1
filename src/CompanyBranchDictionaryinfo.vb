Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Shared table object for CompanyBranchDictionary, held on the outer page and used by the
    ''' delete page through ParentPage.
    ''' </summary>
    Public CompanyBranchDictionary As cCompanyBranchDictionary

    '
    ' Table class for CompanyBranchDictionary
    '
    Public Class cCompanyBranchDictionary
        Inherits cTable

        Public BranchID, LanguageID, zName, Address, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyBranchDictionary", "CompanyBranchDictionary")
            BranchID = AddField("BranchID")
            LanguageID = AddField("LanguageID")
            ' AddField receives "Name" alongside the member name zName, as zEmail is given "Email"
            ' in the archive table.
            zName = AddField("zName", "Name")
            Address = AddField("Address")
            UserID_Add = AddField("UserID_Add")
            Date_Add = AddField("Date_Add")
            UserID_Edit = AddField("UserID_Edit")
            Date_Edit = AddField("Date_Edit")
        End Sub

        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                ' The key is the pair BranchID and LanguageID: two rows with BranchID 5 are
                ' distinct when their LanguageID values differ, for example 1 and 2.
                Return New cField() {BranchID, LanguageID}
            End Get
        End Property
    End Class
End Class
