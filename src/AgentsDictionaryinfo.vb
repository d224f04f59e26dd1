Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The outer page keeps the table object here, so page classes reach this same instance through
    ''' ParentPage.
    ''' </summary>
    Public AgentsDictionary As cAgentsDictionary

    '
    ' Table class for AgentsDictionary
    '
    Public Class cAgentsDictionary
        Inherits cTable

        Public AgentID, LanguageID, AgentName As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("AgentsDictionary", "AgentsDictionary")
            AgentID = AddField("AgentID")
            ' Language must already be set when this runs, since the third argument comes from
            ' Language.Phrase; the add page reports LanguageID.FldErrMsg when the value is not an
            ' integer.
            LanguageID = AddField("LanguageID", , Language.Phrase("IncorrectInteger"))
            AgentName = AddField("AgentName")
        End Sub

        ''' <summary>
        ''' AgentID alone identifies a row.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {AgentID}
            End Get
        End Property
    End Class
End Class
