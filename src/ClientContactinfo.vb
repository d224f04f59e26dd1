Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Shared ClientContact table object, held on the outer page.
    ''' </summary>
    Public ClientContact As cClientContact

    '
    ' Table class for ClientContact
    '
    Public Class cClientContact
        Inherits cTable

        ''' <summary>
        ''' Nine fields, each added in the constructor under its own member name.
        ''' </summary>
        Public ClientContactID, CompanyID, RegisteredFromApplicationID, ClientID, ClientContactTypeID, Contact, IsActive, Sort, CreateDate As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("ClientContact", "ClientContact")
            ClientContactID = AddField("ClientContactID")
            CompanyID = AddField("CompanyID")
            RegisteredFromApplicationID = AddField("RegisteredFromApplicationID")
            ClientID = AddField("ClientID")
            ClientContactTypeID = AddField("ClientContactTypeID")
            Contact = AddField("Contact")
            IsActive = AddField("IsActive")
            Sort = AddField("Sort")
            CreateDate = AddField("CreateDate")
        End Sub

        ''' <summary>
        ''' ClientContactID is the only key field; CompanyID, ClientID and the other ID fields are
        ''' plain fields for this class.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {ClientContactID}
            End Get
        End Property
    End Class
End Class
