Public Class Form3

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Hiding does not raise FormClosed, so IsDeleting is left unchanged.
        Me.Hide()
    End Sub

    Private Sub Form3_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Form1.IsDeleting = False
    End Sub
End Class
