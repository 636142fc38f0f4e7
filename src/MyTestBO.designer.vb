Imports MicroFour.StrataFrame.Business
Imports System.ComponentModel
Imports MicroFour.StrataFrame.UI.Windows.Forms

<Serializable()> _
Partial Public Class MyTestBO
    Inherits BusinessLayer

    Private components As System.ComponentModel.IContainer

    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


#Region " Component Designer Generated Code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        'STRATAFRAME_DESIGNER_CODE_MARKER
    End Sub
#End Region

#Region "Sort code"
#End Region

    Private Shared _PrimaryKeyFields() As String = New String() {"my_pk"}

    Public Enum MyTestBOFieldNames
        my_pk
        my_Status
        CUSTOM_FIELD
    End Enum

#Region "RequiredFields"
    <Browsable(False)> _
      <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property
#End Region

#Region "ParentRelationship"
    <Browsable(False)> _
      <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property
#End Region

#Region "properties"

    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[my_pk],[my_Status]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "Testing"
        End Get
    End Property


    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "MyTest"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property


#End Region

#Region "Private Methods"

    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Dim ary(1) As System.Data.DataColumn
        ary(0) = New System.Data.DataColumn("my_pk", GetType(System.Int32))
        ary(1) = New System.Data.DataColumn("my_Status", GetType(System.Int32))
        Return ary
    End Function

#End Region

#Region "Add Broken Rule"
    'these overloads will use MyTestBOFieldNames instead of System.Enum as the type of field parameter.  This will enforce the better to use enums.
    Protected Overloads Sub AddBrokenRule(ByVal Field As MyTestBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub
    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As MyTestBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub
    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

#End Region

#Region "Field metadata"
    Private Shared _AllFieldsList As List(Of String)
    Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)

    Public Overrides ReadOnly Property AllFieldsList() As List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property

    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property
#End Region


#Region "final creatable parts (property accessors, MaxLength, sort code)"
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _ComponentType As System.Type = GetType(MyTestBO)
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary = New PropertyDescriptorDictionary(7)

    Shared Sub New()
        _PropertyDescriptors.Add("my_pk", New Field_my_pk_Descriptor())
        _PropertyDescriptors.Add("my_Status", New Field_my_Status_Descriptor())

        _AllFieldsList = New List(Of String)(2)
        _AllFieldsList.Add("my_pk")
        _AllFieldsList.Add("my_Status")

        _FieldDbTypes = New Dictionary(Of String, DbType)(2)
        _FieldDbTypes.Add("my_pk", DbType.Int32)
        _FieldDbTypes.Add("my_Status", DbType.Int32)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(3)
        _FieldEnums.Add("my_pk", MyTestBOFieldNames.my_pk)
        _FieldEnums.Add("my_Status", MyTestBOFieldNames.my_Status)
        _FieldEnums.Add("CUSTOM_FIELD", MyTestBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(2)
        _FieldLengths.Add("my_pk", 4)
        _FieldLengths.Add("my_Status", 4)

        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(2)
        _FieldNativeDbTypes.Add("my_pk", SqlDbType.Int)
        _FieldNativeDbTypes.Add("my_Status", SqlDbType.Int)

        _FieldPermissionKeys = New Dictionary(Of String, String)(2)
    End Sub

    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim val As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return val
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

    Private Class Field_my_pk_Descriptor
        Inherits FieldPropertyDescriptor

        Private _PropertyType As System.Type = GetType(Integer)

        Public Sub New()
            MyBase.New("my_pk")
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, MyTestBO).my_pk
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal Value As Object)
            CType(component, MyTestBO).my_pk = CInt(Value)
        End Sub

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return _PropertyType
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return MyTestBO._ComponentType
            End Get
        End Property
    End Class

    Private Class Field_my_Status_Descriptor
        Inherits FieldPropertyDescriptor

        Private _PropertyType As System.Type = GetType(Integer)

        Public Sub New()
            MyBase.New("my_Status")
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, MyTestBO).my_Status
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal Value As Object)
            CType(component, MyTestBO).my_Status = CInt(Value)
        End Sub

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return _PropertyType
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return MyTestBO._ComponentType
            End Get
        End Property
    End Class
#End Region

End Class
