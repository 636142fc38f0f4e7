' Field security, data binding, serialization and the designer's container.
Public Class FrameworkJobsTests

    <Fact()> _
    Public Sub CheckFieldSecurityHandlersDecideTheFieldPermission()
        Dim bo As New MyTestBO()
        Dim customField As String = Nothing
        ' The handler runs inside each GetFieldPermission call. Permissions start as granted, so
        ' only my_Status is denied here.
        AddHandler bo.CheckFieldSecurity, _
            Sub(sender, e)
                If e.Field = MyTestBO.MyTestBOFieldNames.my_Status Then e.Permission.Granted = False
                If e.Field = MyTestBO.MyTestBOFieldNames.CUSTOM_FIELD Then customField = e.CustomField
            End Sub
        Assert.True(bo.GetFieldPermission("my_pk").Granted)
        Assert.False(bo.GetFieldPermission("my_Status").Granted)
        ' "Total" is not a field name, so it reaches the handler as CUSTOM_FIELD, and its name
        ' arrives in CustomField.
        Assert.True(bo.GetFieldPermission("Total").Granted)
        Assert.Equal("Total", customField)
    End Sub

    <Fact()> _
    Public Sub TypeDescriptorBindsTheFieldsOfTheCurrentRow()
        Dim bo As New MyTestBO()
        bo.AddNew()
        ' The BusinessLayerDescriptionProvider attribute makes this return the object's own field
        ' descriptors, so the count of 2 excludes Component's properties.
        Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(bo)
        properties("my_Status").SetValue(bo, 9)
        Assert.Equal(9, bo.my_Status)
        Assert.Equal(9, properties("my_Status").GetValue(bo))
        Assert.Equal(2, properties.Count)
    End Sub

    <Fact()> _
    Public Sub DataContractSerializerKeepsTheRowsAndTheCurrentRow()
        Dim bo As New MyTestBO()
        bo.AddNew()
        bo.my_pk = 1
        bo.AddNew()
        bo.my_pk = 2
        bo.CurrentRowIndex = 0
        ' DataTable has to be a known type because the serialized data holds the whole table. The
        ' row index is kept too, so the copy starts on row 0 with pk 1.
        Dim serializer As New DataContractSerializer(GetType(MyTestBO), {GetType(DataTable)})
        Dim stream As New MemoryStream()
        serializer.WriteObject(stream, bo)
        stream.Position = 0
        Dim copy As MyTestBO = CType(serializer.ReadObject(stream), MyTestBO)
        Assert.Equal(2, copy.CurrentDataTable.Rows.Count)
        Assert.Equal(1, copy.my_pk)
        copy.CurrentRowIndex = 1
        Assert.Equal(2, copy.my_pk)
    End Sub

    <Fact()> _
    Public Sub DisposingTheContainerDisposesTheObject()
        Dim container As New Container()
        ' Disposing the container has to reach the object and raise Component's Disposed event.
        Dim bo As New MyTestBO(container)
        Dim disposed As Boolean = False
        AddHandler bo.Disposed, Sub(sender, e) disposed = True
        container.Dispose()
        Assert.True(disposed)
    End Sub

End Class
