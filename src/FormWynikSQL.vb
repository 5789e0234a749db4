''' <summary>
''' Result window: OK closes it, and the other button, when OknoKonfig is set, calls that window's
''' TestTow with False and this window.
''' </summary>
Public Class FormWynikSQL
    Friend OknoKonfig As FormKonfig = Nothing
    Private Sub ButOk_Click(sender As Object, e As EventArgs) Handles ButOk.Click
        Me.Close()
    End Sub

    Private Sub ButDod_Click(sender As Object, e As EventArgs) Handles ButDod.Click
        If OknoKonfig IsNot Nothing Then
            OknoKonfig.TestTow(False, Me)
        End If
    End Sub
End Class
