''' <summary>
''' Confirmation dialog. Msg2 is the first line of the question and Msg the second. YN becomes "Y"
''' only through Button2; Button1, or closing it any other way, leaves "N".
''' </summary>
Public Class request

    Private Sub request_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        YN.Text = "N"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        YN.Text = "Y"
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        YN.Text = "N"
        Me.Close()
    End Sub
End Class
