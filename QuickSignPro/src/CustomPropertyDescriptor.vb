Imports System.ComponentModel

''' <summary>
''' Links a grid row to one CustomProperty. Every read and write goes straight to that object, and
''' the component argument is ignored.
''' </summary>
Public Class CustomPropertyDescriptor
    Inherits PropertyDescriptor

    Public Sub New(ByRef myProperty As CustomProperty, ByVal attrs As Attribute())
        ' Mono's grid files rows by Name, so same-named rows of other categories need names of their own.
        MyBase.New(myProperty.Category & "|" & myProperty.Name, attrs)
        m_Property = myProperty
    End Sub

    ''' <summary>
    ''' Equality uses the value's own Equals, so reference types that do not override it are
    ''' compared by identity.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        ' If no default value is specified, then property cannot be reset.
        If IsNothing(m_Property.DefaultValue) Then
            Return False
        End If

        Return Not Object.Equals(Me.m_Property.Value, m_Property.DefaultValue)
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        'Returns the current value of the property on component.
        Return Me.m_Property.Value
    End Function

    Public Overrides ReadOnly Property Description() As String
        Get
            'Gets the description of the member.
            If Me.m_Property.Description = String.Empty Then
                Return Me.m_Property.Name
            Else
                Return Me.m_Property.Description
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Category() As String
        Get
            ' Mono's grid looks categories up among row labels, so a category named like a row
            ' ("Image", "Text") is lost; the trailing space keeps the two apart.
            Return Me.m_Property.Category & " "
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return Me.m_Property.Name
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Me.m_Property.ReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Assigns the stored default object itself, so after a reset Value and DefaultValue refer to
    ''' the same instance.
    ''' </summary>
    Public Overrides Sub ResetValue(ByVal component As Object)
        'Reset Value to default value, if specified.
        Me.m_Property.Value = Me.m_Property.DefaultValue
    End Sub

    ''' <summary>
    ''' When value and default are both Nothing, nothing is persisted. Otherwise the result depends
    ''' on the value's own Equals.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        'Check to see whether property should be persisted.
        Dim value As Object = GetValue(component)

        If (Me.m_Property.DefaultValue Is Nothing) AndAlso (value Is Nothing) Then
            Return False
        End If

        Return Not Object.Equals(value, Me.m_Property.DefaultValue)
    End Function

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        'Set the value of the property
        Me.m_Property.Value = value
    End Sub

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            'Gets the type of the property
            Return m_Property.Type
        End Get
    End Property

    Public Overrides Function GetEditor(ByVal editorBaseType As System.Type) As Object
        If editorBaseType Is GetType(System.Drawing.Design.UITypeEditor) Then
            Return m_Property.Editor
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' A converter set on the setting wins. Otherwise the base class picks one from PropertyType.
    ''' </summary>
    Public Overrides ReadOnly Property Converter() As System.ComponentModel.TypeConverter
        Get
            If Not IsNothing(m_Property.Converter) Then
                Return m_Property.Converter
            Else
                Return MyBase.Converter
            End If
        End Get
    End Property

    Private m_Property As CustomProperty

End Class
