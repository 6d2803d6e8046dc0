Public Class Form3

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Hiding does not raise FormClosed, so the running deletion is stopped here.
        Form1.IsDeleting = False
        Me.Hide()
    End Sub

    Private Sub Form3_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Form1.IsDeleting = False
    End Sub
End Class
