Imports System.Data.SQLite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers

    ''' <summary>Answers the next modal dialog (a message box) with the given result, as a user would.</summary>
    Friend Sub AnswerDialog(result As DialogResult)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal Then
                                       t.Stop()
                                       f.DialogResult = result
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Friend Function NewTempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "bxtest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    Friend Function Query(db As String, sql As String) As Object
        Using con As New SQLiteConnection("Data Source=" & db)
            con.Open()
            Using cmd = con.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
