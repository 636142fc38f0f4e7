' Stand-in for the business framework's BusinessLayer (no registry serves it): the base of a
' business object over one table, holding its rows in a DataTable, filling and saving them through
' an ADO.NET connection registered in DataSources, and checking its rules before a save.

Namespace Business

    <Serializable()> _
    <TypeDescriptionProvider(GetType(BusinessLayerDescriptionProvider))> _
    Public MustInherit Class BusinessLayer
        Inherits Component
        Implements ISerializable

        Private Shared _DataSources As New Dictionary(Of String, DbConnection)

        Private _CurrentDataTable As DataTable
        Private _CurrentRowIndex As Integer = -1
        Private _RequiredFields As New RequiredFieldsCollection()
        Private _ParentRelationship As IBusinessParentRelationship
        Private _BrokenRules As New Dictionary(Of String, String)

        Public Event CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        Public Event SetDefaultValues()

        Public Sub New()
            _CurrentDataTable = New DataTable(TableName)
            _CurrentDataTable.Columns.AddRange(CreateTableSchema())
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            _CurrentDataTable = CType(info.GetValue("CurrentDataTable", GetType(DataTable)), DataTable)
            _CurrentRowIndex = info.GetInt32("CurrentRowIndex")
        End Sub

        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("CurrentDataTable", _CurrentDataTable)
            info.AddValue("CurrentRowIndex", _CurrentRowIndex)
        End Sub

#Region "Table description"
        Protected MustOverride ReadOnly Property AllFieldNames() As String
        Public MustOverride ReadOnly Property Database() As String
        Public MustOverride ReadOnly Property PrimaryKeyFields() As String()
        Public MustOverride ReadOnly Property TableName() As String
        Public MustOverride ReadOnly Property TableSchema() As String
        Public MustOverride ReadOnly Property AllFieldsList() As List(Of String)
        Public MustOverride ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
        Public MustOverride ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Public MustOverride ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Public MustOverride ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
        Public MustOverride ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
        Protected MustOverride ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Protected Friend MustOverride ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Public MustOverride Function GetFieldEnumType() As System.Type
        Protected MustOverride Function CreateTableSchema() As DataColumn()
        Protected MustOverride Function CreateNewFieldSecurityEventArgs(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Protected MustOverride Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
#End Region

#Region "Rows"
        Public Overridable Property RequiredFields() As RequiredFieldsCollection
            Get
                Return _RequiredFields
            End Get
            Set(ByVal Value As RequiredFieldsCollection)
                _RequiredFields = Value
            End Set
        End Property

        Public Overridable Property ParentRelationship() As IBusinessParentRelationship
            Get
                Return _ParentRelationship
            End Get
            Set(ByVal Value As IBusinessParentRelationship)
                _ParentRelationship = Value
            End Set
        End Property

        Public Shared ReadOnly Property DataSources() As Dictionary(Of String, DbConnection)
            Get
                Return _DataSources
            End Get
        End Property

        Public ReadOnly Property CurrentDataTable() As DataTable
            Get
                Return _CurrentDataTable
            End Get
        End Property

        Public Property CurrentRowIndex() As Integer
            Get
                Return _CurrentRowIndex
            End Get
            Set(ByVal Value As Integer)
                _CurrentRowIndex = Value
            End Set
        End Property

        Public ReadOnly Property CurrentRow() As DataRow
            Get
                Return _CurrentDataTable.Rows(_CurrentRowIndex)
            End Get
        End Property

        Public ReadOnly Property BrokenRules() As Dictionary(Of String, String)
            Get
                Return _BrokenRules
            End Get
        End Property

        Public Sub AddNew()
            _CurrentDataTable.Rows.Add(_CurrentDataTable.NewRow())
            _CurrentRowIndex = _CurrentDataTable.Rows.Count - 1
            RaiseEvent SetDefaultValues()
        End Sub
#End Region

#Region "Fill and save"
        Public Sub FillAll()
            Using cmd As DbCommand = DataSources(Database).CreateCommand()
                cmd.CommandText = "SELECT " & AllFieldNames & " FROM [" & TableSchema & "].[" & TableName & "]"
                _CurrentDataTable.Clear()
                Using reader As DbDataReader = cmd.ExecuteReader()
                    _CurrentDataTable.Load(reader)
                End Using
            End Using
            _CurrentRowIndex = If(_CurrentDataTable.Rows.Count > 0, 0, -1)
        End Sub

        Public Function Save() As Boolean
            _BrokenRules.Clear()
            For i As Integer = 0 To _CurrentDataTable.Rows.Count - 1
                If (_CurrentDataTable.Rows(i).RowState And (DataRowState.Added Or DataRowState.Modified)) <> 0 Then
                    _CurrentRowIndex = i
                    RunRules()
                End If
            Next
            If _BrokenRules.Count > 0 Then Return False

            Dim table As String = "[" & TableSchema & "].[" & TableName & "]"
            For Each row As DataRow In _CurrentDataTable.Rows
                Using cmd As DbCommand = DataSources(Database).CreateCommand()
                    If row.RowState = DataRowState.Added Then
                        cmd.CommandText = "INSERT INTO " & table & " (" & AllFieldNames & ") VALUES (@" & String.Join(",@", AllFieldsList) & ")"
                    ElseIf row.RowState = DataRowState.Modified Then
                        cmd.CommandText = "UPDATE " & table & " SET " & String.Join(",", AllFieldsList.Select(Function(f) "[" & f & "]=@" & f)) & _
                            " WHERE " & String.Join(" AND ", PrimaryKeyFields.Select(Function(f) "[" & f & "]=@Original_" & f))
                        For Each field As String In PrimaryKeyFields
                            AddParameter(cmd, "@Original_" & field, FieldDbTypes(field), row(field, DataRowVersion.Original))
                        Next
                    Else
                        Continue For
                    End If
                    For Each field As String In AllFieldsList
                        AddParameter(cmd, "@" & field, FieldDbTypes(field), row(field))
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            Next
            _CurrentDataTable.AcceptChanges()
            Return True
        End Function

        Private Shared Sub AddParameter(ByVal Command As DbCommand, ByVal Name As String, ByVal Type As DbType, ByVal Value As Object)
            Dim param As DbParameter = Command.CreateParameter()
            param.ParameterName = Name
            param.DbType = Type
            param.Value = Value
            Command.Parameters.Add(param)
        End Sub
#End Region

#Region "Rules"
        Public Sub RunRules()
            For Each field As String In RequiredFields
                If CurrentRow.IsNull(field) Then AddBrokenRule(field, "A value is required.")
            Next
            RaiseEvent CheckRulesOnCurrentRow(New CheckRulesEventArgs())
        End Sub

        Protected Sub AddBrokenRule(ByVal Field As [Enum], ByVal ErrorMessage As String)
            AddBrokenRule(Field.ToString(), ErrorMessage)
        End Sub

        Protected Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
            _BrokenRules(FieldName) = ErrorMessage
        End Sub

        Protected Sub AddBrokenRuleByKey(ByVal Field As [Enum], ByVal ErrorMessageKey As String)
            AddBrokenRule(Field.ToString(), ErrorMessageKey)
        End Sub

        Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
            AddBrokenRule(FieldName, ErrorMessageKey)
        End Sub
#End Region

#Region "Field security"
        Public Function GetFieldPermission(ByVal FieldName As String) As Security.PermissionInfo
            Dim field As [Enum] = Nothing
            Dim customField As String = Nothing
            If Not FieldEnums.TryGetValue(FieldName, field) Then
                field = FieldEnums("CUSTOM_FIELD")
                customField = FieldName
            End If
            Dim key As String = Nothing
            FieldPermissionKeys.TryGetValue(FieldName, key)
            Dim e As CheckFieldSecurityEventArgsBase = CreateNewFieldSecurityEventArgs(field, customField, key, New Security.PermissionInfo())
            OnCheckFieldSecurity(e)
            Return e.Permission
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Hands a business object's own PropertyDescriptors to TypeDescriptor, and so to data binding.
    ''' </summary>
    Friend Class BusinessLayerDescriptionProvider
        Inherits TypeDescriptionProvider

        Public Sub New()
            MyBase.New(TypeDescriptor.GetProvider(GetType(Component)))
        End Sub

        Public Overrides Function GetTypeDescriptor(ByVal objectType As System.Type, ByVal instance As Object) As ICustomTypeDescriptor
            Return New BusinessLayerTypeDescriptor(MyBase.GetTypeDescriptor(objectType, instance), TryCast(instance, BusinessLayer))
        End Function
    End Class

    Friend Class BusinessLayerTypeDescriptor
        Inherits CustomTypeDescriptor

        Private _Instance As BusinessLayer

        Public Sub New(ByVal Parent As ICustomTypeDescriptor, ByVal Instance As BusinessLayer)
            MyBase.New(Parent)
            _Instance = Instance
        End Sub

        Public Overrides Function GetProperties() As PropertyDescriptorCollection
            If _Instance Is Nothing Then Return MyBase.GetProperties()
            Return New PropertyDescriptorCollection(_Instance.PropertyDescriptors.Values.ToArray())
        End Function
    End Class

End Namespace
