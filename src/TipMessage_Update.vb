''' <summary>
''' Closes on either button and records the choice in CheckOK: True for SimpleButton1, False for
''' SimpleButton2.
''' </summary>
Public Class TipMessage_Update
    ''' <summary>
    ''' Stays False if the window closes any other way.
    ''' </summary>
    Public CheckOK As Boolean = False

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        CheckOK = True
        Me.Close()
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        CheckOK = False
        Me.Close()
    End Sub
End Class
