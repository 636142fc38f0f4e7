Imports MicroFour.StrataFrame.Business
Imports System.ComponentModel
Imports MicroFour.StrataFrame.UI.Windows.Forms

Partial Public Class MyTestBO


    <BusinessFieldDisplayInEditor()> _
  <Description("Primary Key")> _
  <Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property my_pk() As Integer
        Get
            ' A DBNull in the column makes this CType throw, so the row must hold a value before
            ' it is read.
            Return CType(CurrentRow.Item("my_pk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow.Item("my_pk") = Value
        End Set
    End Property

    <BusinessFieldDisplayInEditor()> _
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Description("Status")> _
  Public Property my_Status() As Integer
        Get
            Return CType(CurrentRow.Item("my_Status"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow.Item("my_Status") = Value
        End Set
    End Property

    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(MyTestBOFieldNames)
    End Function

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As MicroFour.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of MyTestBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function
    Public Delegate Sub CheckFieldSecurityEventHandler(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of MyTestBOFieldNames))
    Public Event CheckFieldSecurity As CheckFieldSecurityEventHandler

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        ' The cast only succeeds because CreateNewFieldSecurityEventArgs builds the args with
        ' MyTestBOFieldNames; change that type there and this line throws.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of MyTestBOFieldNames)))
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Component Designer.

        InitializeComponent()

        'Add any initialization after the InitializeComponent call
        AddHandlers()
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As IContainer)
        MyBase.New()
        ' A Nothing Container throws here, before InitializeComponent or AddHandlers run.
        Container.Add(Me)
        'This call is required by the Component Designer.

        InitializeComponent()

        'Add any initialization after the InitializeComponent call
        AddHandlers()
    End Sub

    ''' <summary>
    ''' Needed because the class is Serializable; without AddHandlers here, a deserialized object
    ''' would run no rule or default-value hooks.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'This call is required by the Component Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent call
        AddHandlers()
    End Sub

    ''' <summary>
    ''' Every constructor calls this once; a second call on the same object would attach each
    ''' handler twice and run it twice.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler CheckRulesOnCurrentRow, AddressOf MyTestBO_CheckRulesOnCurrentRow
        AddHandler SetDefaultValues, AddressOf MyTestBO_SetDefaultValues
    End Sub

    Private Sub MyTestBO_CheckRulesOnCurrentRow(ByVal e As MicroFour.StrataFrame.Business.CheckRulesEventArgs)

        'Called after RunRules(), which checks that the RequiredFields have values, and calls OnCheckRules(), which checks the MaxLength of Character fields.
        'RunRules is called automatically upon attempts to commit changes (in a EndEdit call within a CommitChanges).
        'Use an OpenRowSet to access a database from within rules.

    End Sub
    Private Sub MyTestBO_SetDefaultValues()

        'Called when rows are added to the main table by an AddNew call against the table.
        'You can set column defaults that are easier to set programmatically here.
        'If the BO is configured to update via SP's, SP defaults will have overwritten data table defaults by time this method is called.
    End Sub

End Class
