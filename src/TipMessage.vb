''' <summary>
''' Closes the message window when SimpleButton1 is clicked, with no other result.
''' </summary>
Public Class TipMessage

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
    End Sub
End Class
