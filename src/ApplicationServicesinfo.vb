Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Shared table object for ApplicationServices, held on the outer page like the other tables.
    ''' </summary>
    Public ApplicationServices As cApplicationServices

    '
    ' Table class for ApplicationServices
    '
    Public Class cApplicationServices
        Inherits cTable

        Public ApplicationServiceID, ApplicationID, ServiceName, ServiceDescription As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("ApplicationServices", "ApplicationServices")
            ApplicationServiceID = AddField("ApplicationServiceID")
            ApplicationID = AddField("ApplicationID")
            ServiceName = AddField("ServiceName")
            ServiceDescription = AddField("ServiceDescription")
        End Sub

        ''' <summary>
        ''' ApplicationServiceID alone identifies a row; ApplicationID is an ordinary field here and
        ''' not part of the key.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {ApplicationServiceID}
            End Get
        End Property
    End Class
End Class
