''' <summary>
''' Stores one grid row: its name, current value, declared type and display metadata, which
''' CustomPropertyDescriptor reads and writes. The constructor copies the initial value into
''' DefaultValue, so reset restores the construction value, and the row counts as changed once Value
''' differs from it. Name, Type, ReadOnly and Visible are fixed after construction; the other
''' members can be changed at any time.
''' </summary>
Public Class CustomProperty
    Private sName As String = String.Empty
    Private bReadOnly As Boolean = False
    Private bVisible As Boolean = True
    Private objValue As Object = Nothing
    Private objDefaultValue As Object = Nothing
    ''' <summary>
    ''' Handed to the grid only when it asks for a UITypeEditor.
    ''' </summary>
    Private m_editor As Object = Nothing
    Private m_category As String = String.Empty
    Private m_description As String = String.Empty
    Private m_Tag As Object = Nothing
    ''' <summary>
    ''' When left as Nothing, the descriptor falls back to its base converter.
    ''' </summary>
    Private m_TypeConverter As System.ComponentModel.TypeConverter = Nothing
    ''' <summary>
    ''' Reported to the grid as the property type; it is not checked against the value.
    ''' </summary>
    Private m_type As System.Type

    Public Sub New(ByVal sName As String, ByVal value As Object, _
  ByVal type As System.Type, ByVal bReadOnly As Boolean, ByVal bVisible As Boolean)
        Me.sName = sName
        Me.objValue = value
        ' When the initial value is Nothing, the row can never be reset.
        Me.objDefaultValue = value
        Me.m_type = type
        Me.bReadOnly = bReadOnly
        Me.bVisible = bVisible
    End Sub


    Public ReadOnly Property Type() As System.Type
        Get
            Return Me.m_type
        End Get
    End Property


    Public ReadOnly Property [ReadOnly]() As Boolean
        Get
            Return Me.bReadOnly
        End Get
    End Property


    Public ReadOnly Property Name() As String
        Get
            Return Me.sName
        End Get
    End Property


    Public ReadOnly Property Visible() As Boolean
        Get
            Return Me.bVisible
        End Get
    End Property


    Public Property Value() As Object
        Get
            Return Me.objValue
        End Get
        Set(ByVal value As Object)
            ' No type check is made against Type.
            Me.objValue = value
        End Set
    End Property


    Public Property DefaultValue() As Object
        Get
            Return Me.objDefaultValue
        End Get
        Set(ByVal value As Object)
            ' Changing this moves the reset target and changes whether the value counts as
            ' differing from its default.
            Me.objDefaultValue = value
        End Set
    End Property

    Public Property Editor() As Object
        Get
            Return Me.m_editor
        End Get
        Set(ByVal value As Object)
            Me.m_editor = value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return Me.m_category
        End Get
        Set(ByVal value As String)
            Me.m_category = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.m_description
        End Get
        Set(ByVal value As String)
            Me.m_description = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return Me.m_Tag
        End Get
        Set(ByVal value As Object)
            Me.m_Tag = value
        End Set
    End Property

    Public Property Converter() As System.ComponentModel.TypeConverter
        Get
            Return Me.m_TypeConverter
        End Get
        Set(ByVal value As System.ComponentModel.TypeConverter)
            Me.m_TypeConverter = value
        End Set
    End Property

End Class
