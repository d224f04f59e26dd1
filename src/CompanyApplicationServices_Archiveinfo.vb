Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Shared table object for CompanyApplicationServices_Archive, held on the outer page.
    ''' </summary>
    Public CompanyApplicationServices_Archive As cCompanyApplicationServices_Archive

    '
    ' Table class for CompanyApplicationServices_Archive
    '
    Public Class cCompanyApplicationServices_Archive
        Inherits cTable

        ''' <summary>
        ''' Twenty fields. ComAppServ_ID is an ordinary field here, while the separate ID field is
        ''' the key.
        ''' </summary>
        Public ID, ComAppServ_ID, CompanyID, ApplicationID, ApplicationServiceID, FromDate, ToDate, Notes, IsActive, Price, CurrencyID, IsPaid, PayDate, zEmail, UserID_Add, Date_Add, UserID_Edit, Date_Edit, Action, ActionDate As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyApplicationServices_Archive", "CompanyApplicationServices_Archive")
            ID = AddField("ID")
            ComAppServ_ID = AddField("ComAppServ_ID")
            CompanyID = AddField("CompanyID")
            ApplicationID = AddField("ApplicationID")
            ApplicationServiceID = AddField("ApplicationServiceID")
            FromDate = AddField("FromDate")
            ToDate = AddField("ToDate")
            Notes = AddField("Notes")
            IsActive = AddField("IsActive")
            Price = AddField("Price")
            CurrencyID = AddField("CurrencyID")
            IsPaid = AddField("IsPaid")
            PayDate = AddField("PayDate")
            ' Unlike the other fields, AddField receives a second name here: the member is zEmail,
            ' and "Email" is passed alongside it.
            zEmail = AddField("zEmail", "Email")
            UserID_Add = AddField("UserID_Add")
            Date_Add = AddField("Date_Add")
            UserID_Edit = AddField("UserID_Edit")
            Date_Edit = AddField("Date_Edit")
            Action = AddField("Action")
            ActionDate = AddField("ActionDate")
        End Sub

        ''' <summary>
        ''' ID is the only key field; ComAppServ_ID, CompanyID and the other ID fields are not part
        ''' of it.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {ID}
            End Get
        End Property
    End Class
End Class
