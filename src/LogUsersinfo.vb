Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Holds the LogUsers table object for the page; it stays Nothing until a cLogUsers is assigned
    ''' to it.
    ''' </summary>
    Public LogUsers As cLogUsers

    '
    ' Table class for LogUsers
    '
    Public Class cLogUsers
        Inherits cTable

        ''' <summary>
        ''' zTable and zField are registered under those names but mapped to the columns Table and
        ''' Field, so SQL uses [Table] and [Field] while the Fields keys and language lookups use
        ''' zTable and zField.
        ''' </summary>
        Public Id, DateTime, Script, User, Action, zTable, zField, KeyValue, OldValue, NewValue As cField

        ''' <summary>
        ''' Fields are registered in the order listed, so Fields enumerates Id first. The base
        ''' constructor sets SqlSelect to SELECT * FROM [dbo].[LogUsers].
        ''' </summary>
        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("LogUsers", "LogUsers")
            Id = AddField("Id")
            DateTime = AddField("DateTime")
            Script = AddField("Script")
            User = AddField("User")
            Action = AddField("Action")
            zTable = AddField("zTable", "Table")
            zField = AddField("zField", "Field")
            KeyValue = AddField("KeyValue")
            OldValue = AddField("OldValue")
            NewValue = AddField("NewValue")
        End Sub

        ''' <summary>
        ''' With the single key Id, KeyFilter yields "[Id] = '5'" and KeyUrl yields "Id=5" when Id
        ''' holds 5.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {Id}
            End Get
        End Property
    End Class
End Class
