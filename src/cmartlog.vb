''' <summary>
''' Shows the log file that ralmevoPDA_log writes (Unicode).
''' </summary>
Public Class cmartlog

    Private Sub cmartlog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If System.IO.File.Exists("\Program Files\fenleLor\cwmslog.txt") = True Then
            ' The log is read whole as UTF-16 (Encoding.Unicode); if the file is absent, the box
            ' keeps its designer text and no error is shown.
            LogText.Text = System.IO.File.ReadAllText("\Program Files\fenleLor\cwmslog.txt", System.Text.Encoding.Unicode)
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
