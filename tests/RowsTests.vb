' Rows, fill and save, and the rules before a save. The tests that use the shared DataSources stay
' in this one class, so that xunit runs them one after another.
Public Class RowsTests
    Implements IDisposable

    ''' <summary>
    ''' xunit makes a new instance for each test, so every test starts with empty in-memory tables.
    ''' </summary>
    Private _Connection As New SqliteConnection("Data Source=:memory:")

    Public Sub New()
        _Connection.Open()
        Using cmd As SqliteCommand = _Connection.CreateCommand()
            ' The attached in-memory database named dbo gives the schema-qualified table names
            ' somewhere to resolve, as the file does in the example.
            cmd.CommandText = "ATTACH DATABASE ':memory:' AS dbo"
            cmd.ExecuteNonQuery()
            cmd.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "MyTest.sql"))
            cmd.ExecuteNonQuery()
        End Using
        BusinessLayer.DataSources("Testing") = _Connection
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing drops both in-memory databases. DataSources keeps pointing at this connection
        ' until the next test replaces it.
        _Connection.Dispose()
    End Sub

    <Fact()> _
    Public Sub AddNewMakesTheRowCurrentAndRaisesSetDefaultValues()
        Dim bo As New MyTestBO()
        Dim defaults As Integer = 0
        AddHandler bo.SetDefaultValues, Sub() defaults += 1
        bo.AddNew()
        bo.my_pk = 1
        bo.AddNew()
        bo.my_pk = 2
        bo.my_Status = 20
        ' Moving back to row 0 shows that each value went to the row that was current when it was
        ' set.
        bo.CurrentRowIndex = 0
        Assert.Equal(2, defaults)
        Assert.Equal(1, bo.my_pk)
        Assert.Equal(20, bo.CurrentDataTable.Rows(1)("my_Status"))
    End Sub

    <Fact()> _
    Public Sub SaveInsertsAndUpdatesAndFillAllReadsBack()
        Dim bo As New MyTestBO()
        bo.AddNew()
        bo.my_pk = 1
        bo.my_Status = 5
        bo.AddNew()
        bo.my_pk = 2
        bo.my_Status = 7
        Assert.True(bo.Save())
        ' The first Save left both rows unchanged, so only row 1 is updated, and the update finds
        ' it by its original pk of 2.
        bo.CurrentRowIndex = 1
        bo.my_pk = 3
        bo.my_Status = 8
        Assert.True(bo.Save())

        Dim saved As New MyTestBO()
        saved.FillAll()
        Assert.Equal(2, saved.CurrentDataTable.Rows.Count)
        ' FillAll makes row 0 current whenever any rows come back.
        Assert.Equal(0, saved.CurrentRowIndex)
        Assert.Equal(5, saved.my_Status)
        saved.CurrentRowIndex = 1
        Assert.Equal(3, saved.my_pk)
        Assert.Equal(8, saved.my_Status)
    End Sub

    <Fact()> _
    Public Sub AnEmptyRequiredFieldRefusesTheSave()
        Dim bo As New MyTestBO()
        bo.RequiredFields.Add("my_Status")
        Dim checkedRows As Integer = 0
        AddHandler bo.CheckRulesOnCurrentRow, Sub(e) checkedRows += 1
        bo.AddNew()
        bo.my_pk = 1
        bo.my_Status = 5
        bo.AddNew()
        bo.my_pk = 2
        Assert.False(bo.Save())
        ' Rules run once for each added row, including the valid one, and all of them are checked
        ' before anything is written.
        Assert.Equal(2, checkedRows)
        Assert.Equal("A value is required.", bo.BrokenRules("my_Status"))

        Dim saved As New MyTestBO()
        saved.FillAll()
        ' The refused save wrote nothing, and an empty fill leaves the index at -1.
        Assert.Equal(0, saved.CurrentDataTable.Rows.Count)
        Assert.Equal(-1, saved.CurrentRowIndex)
    End Sub

End Class
