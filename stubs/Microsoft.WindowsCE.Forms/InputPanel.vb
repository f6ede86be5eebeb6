' Stand-in for Microsoft.WindowsCE.Forms, the device's on-screen keyboard. There is no panel to show
' here: it keeps the switch and the current input method that the program sets and reads.

Public Class InputPanel
    Inherits System.ComponentModel.Component

    Public Property Enabled As Boolean
    Public ReadOnly Property InputMethods As New List(Of InputMethod) From {New InputMethod("注音"), New InputMethod("全螢幕手寫")}
    Public Property CurrentInputMethod As InputMethod

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
        CurrentInputMethod = InputMethods(0)
    End Sub
End Class

Public Class InputMethod
    Public ReadOnly Property Name As String

    Friend Sub New(ByVal name As String)
        Me.Name = name
    End Sub
End Class
