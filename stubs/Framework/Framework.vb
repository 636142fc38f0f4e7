' Stand-in for the business framework that src/ imports (no registry serves it): the small types
' of its Business, Security and UI.Windows.Forms namespaces, with only the members that src/ uses.

Namespace Business

    Public Class CheckRulesEventArgs
        Inherits EventArgs
    End Class

    Public MustInherit Class CheckFieldSecurityEventArgsBase
        Inherits EventArgs

        Private _CustomField As String
        Private _PermissionKey As String
        Private _Permission As Security.PermissionInfo

        Protected Sub New(ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo)
            _CustomField = CustomField
            _PermissionKey = PermissionKey
            _Permission = Perm
        End Sub

        Public ReadOnly Property CustomField() As String
            Get
                Return _CustomField
            End Get
        End Property

        Public ReadOnly Property PermissionKey() As String
            Get
                Return _PermissionKey
            End Get
        End Property

        Public Property Permission() As Security.PermissionInfo
            Get
                Return _Permission
            End Get
            Set(ByVal Value As Security.PermissionInfo)
                _Permission = Value
            End Set
        End Property
    End Class

    Public Class CheckFieldSecurityEventArgs(Of T)
        Inherits CheckFieldSecurityEventArgsBase

        Private _Field As T

        Public Sub New(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo)
            MyBase.New(CustomField, PermissionKey, Perm)
            _Field = CType(CObj(Field), T)
        End Sub

        Public ReadOnly Property Field() As T
            Get
                Return _Field
            End Get
        End Property
    End Class

    Public Class RequiredFieldsCollection
        Inherits List(Of String)
    End Class

    Public Interface IBusinessParentRelationship
    End Interface

    Public Class BusinessLayerFieldEnumDictionary
        Inherits Dictionary(Of String, [Enum])

        Public Sub New(ByVal Capacity As Integer)
            MyBase.New(Capacity)
        End Sub
    End Class

    Public Class PropertyDescriptorDictionary
        Inherits Dictionary(Of String, PropertyDescriptor)

        Public Sub New(ByVal Capacity As Integer)
            MyBase.New(Capacity)
        End Sub
    End Class

    Public MustInherit Class FieldPropertyDescriptor
        Inherits PropertyDescriptor

        Public Sub New(ByVal FieldName As String)
            MyBase.New(FieldName, Nothing)
        End Sub

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace Security

    Public Class PermissionInfo
        Private _Granted As Boolean = True

        Public Property Granted() As Boolean
            Get
                Return _Granted
            End Get
            Set(ByVal Value As Boolean)
                _Granted = Value
            End Set
        End Property
    End Class

End Namespace

Namespace UI.Windows.Forms

    <AttributeUsage(AttributeTargets.Property)> _
    Public Class BusinessFieldDisplayInEditorAttribute
        Inherits Attribute
    End Class

End Namespace
