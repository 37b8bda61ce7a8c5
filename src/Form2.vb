Public Class Form2

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub Form2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPreview routes Escape here even while the text box has focus.
        If e.KeyChar = ChrW(Keys.Escape) Then
            ' Hiding, not closing, leaves this instance undisposed.
            Me.Hide()
        End If
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Contact_Click(sender As Object, e As EventArgs) Handles Contact.Click

    End Sub
End Class
