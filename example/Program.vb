' The library in use: `dotnet run --project example -- 1=5 2=7 3=` updates or adds each pk=status
' row of MyTest in Testing.db (the current folder's SQLite file standing in for SQL Server), saves,
' and prints the rows.
Module Program

    Sub Main(ByVal Args() As String)
        ' Checked before the ATTACH below, so only a database file that did not exist yet gets the
        ' schema script.
        Dim isNew As Boolean = Not File.Exists("Testing.db")
        Dim connection As New SqliteConnection("Data Source=:memory:")
        connection.Open()
        Using cmd As SqliteCommand = connection.CreateCommand()
            cmd.CommandText = "ATTACH DATABASE @File AS dbo"
            cmd.Parameters.AddWithValue("@File", "Testing.db")
            cmd.ExecuteNonQuery()
            If isNew Then
                cmd.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "MyTest.sql"))
                cmd.ExecuteNonQuery()
            End If
        End Using
        ' FillAll and Save find their connection under the object's Database name, so this key has
        ' to match it.
        BusinessLayer.DataSources("Testing") = connection

        Dim bo As New MyTestBO()
        bo.RequiredFields.Add("my_Status")
        bo.FillAll()
        For Each arg As String In Args
            Dim parts() As String = arg.Split("="c)
            Dim found As Boolean = False
            For i As Integer = 0 To bo.CurrentDataTable.Rows.Count - 1
                bo.CurrentRowIndex = i
                ' Each argument is "pk=status". A pk that is not a number makes CInt throw, and an
                ' argument without "=" fails on parts(1).
                If bo.my_pk = CInt(parts(0)) Then found = True : Exit For
            Next
            ' The scan leaves the last row current when no pk matches, so a new row must be added
            ' before the pk is set.
            If Not found Then
                bo.AddNew()
                bo.my_pk = CInt(parts(0))
            End If
            ' For "3=" the status is "", so it is left as is, and a new row 3 keeps a null status
            ' that breaks the required-field rule.
            If parts(1) <> "" Then bo.my_Status = CInt(parts(1))
        Next
        If Not bo.Save() Then
            For Each rule As KeyValuePair(Of String, String) In bo.BrokenRules
                Console.WriteLine(rule.Key & ": " & rule.Value)
            Next
        End If

        ' A fresh object re-reads the table, so the output shows what was stored rather than the
        ' edited rows.
        Dim saved As New MyTestBO()
        saved.FillAll()
        For i As Integer = 0 To saved.CurrentDataTable.Rows.Count - 1
            saved.CurrentRowIndex = i
            Console.WriteLine(saved.my_pk & " " & saved.my_Status)
        Next
    End Sub

End Module
