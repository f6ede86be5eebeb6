' Stand-in for System.Data.SqlServerCe (SQL Server Compact): the error that every failing call raises,
' with the error list that the program's ShowCEErrors reads.

Public Class SqlCeException
    Inherits Common.DbException

    Private ReadOnly list As New SqlCeErrorCollection

    Public Sub New(ByVal message As String)
        MyBase.New(message)
        list.Add(New SqlCeError(message))
    End Sub

    Public ReadOnly Property Errors() As SqlCeErrorCollection
        Get
            Return list
        End Get
    End Property
End Class

Public Class SqlCeErrorCollection
    Inherits ObjectModel.Collection(Of SqlCeError)
End Class

Public Class SqlCeError
    Public ReadOnly Property HResult As Integer = &H80004005
    Public ReadOnly Property Message As String
    Public ReadOnly Property NativeError As Integer = 0
    Public ReadOnly Property Source As String = "SQLite"
    Public ReadOnly Property NumericErrorParameters As Integer() = {0, 0, 0}
    Public ReadOnly Property ErrorParameters As String() = {"", "", ""}

    Friend Sub New(ByVal message As String)
        Me.Message = message
    End Sub
End Class
