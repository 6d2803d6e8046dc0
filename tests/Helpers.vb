Imports System.Data.SQLite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers

    ''' <summary>The dialog that was answered last.</summary>
    Friend LastDialog As Form
    ''' <summary>
    ''' Polling timer of the latest OnDialog call, kept so that a newer call can stop it before
    ''' starting its own.
    ''' </summary>
    Private pending As Timer

    ''' <summary>Answers the next modal dialog (a message box) with the given result, as a user would.</summary>
    Friend Sub AnswerDialog(result As DialogResult)
        ' Setting DialogResult on a modal form closes it and makes that value the dialog's return.
        OnDialog(Sub(f) f.DialogResult = result)
    End Sub

    ''' <summary>Types a file name into the next file dialog and presses its Save button.</summary>
    Friend Sub SaveAs(fileName As String)
        OnDialog(Sub(f)
                     ' The first editable (DropDown style) combo box is taken as the file name
                     ' field.
                     f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                     f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                 End Sub)
    End Sub

    Private Sub OnDialog(answer As Action(Of Form))
        ' Only the latest request stays active, so an earlier request whose dialog never appeared
        ' is dropped.
        If pending IsNot Nothing Then pending.Stop()
        ' Polling every 50 ms lets the caller register the answer before the blocking call that
        ' shows the dialog.
        Dim t As New Timer With {.Interval = 50}
        pending = t
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal Then
                                       ' Stopping before answering keeps a later tick from
                                       ' answering the same dialog again.
                                       t.Stop()
                                       LastDialog = f
                                       answer(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Friend Function NewTempDir() As String
        ' Each call makes a new empty directory; nothing here deletes it.
        Dim d = Path.Combine(Path.GetTempPath(), "bxtest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    Friend Function Query(db As String, sql As String) As Object
        Using con As New SQLiteConnection("Data Source=" & db)
            con.Open()
            Using cmd = con.CreateCommand()
                cmd.CommandText = sql
                ' Returns the first column of the first row, or Nothing when the query yields no
                ' rows.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
