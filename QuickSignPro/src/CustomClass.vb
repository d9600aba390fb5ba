' Presents an ordered list of CustomProperty entries to a property grid as if they were the
' properties of one object. GetProperties with attributes wraps each visible entry in a
' CustomPropertyDescriptor, and those descriptors read and write the wrapped entry rather than the
' component they are handed. The other descriptor members pass through to TypeDescriptor with
' noCustomTypeDesc set to True, so they report the class's own reflected metadata. Entries are
' found by name through linear scans that stop at the first match, and nothing prevents duplicate
' names.
Imports System.ComponentModel

Public Class CustomClass
    Inherits CollectionBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' No name check is made, so a duplicate name is stored, but only the earlier entry can be
    ''' reached by name.
    ''' </summary>
    Public Sub Add(ByVal Value As CustomProperty)
        List.Add(Value)
    End Sub

    ''' <summary>
    ''' Only the first entry with a matching name is removed, and a name that is absent is ignored.
    ''' The immediate Exit Sub matters because changing the list invalidates the running enumerator.
    ''' </summary>
    Public Sub Remove(ByVal Name As String)
        Dim MyProperty As CustomProperty

        For Each MyProperty In List
            If MyProperty.Name = Name Then List.Remove(MyProperty) : Exit Sub
        Next
    End Sub

    Default Public Property Item(ByVal index As Integer) As CustomProperty
        Get
            Return CType(List.Item(index), CustomProperty)
        End Get
        Set(ByVal Value As CustomProperty)
            List.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the first entry whose name matches, or Nothing. The setter replaces that
    ''' same entry in place and leaves the list unchanged when no entry matches, so it never adds
    ''' one.
    ''' </summary>
    Public Property ItemByName(ByVal name As String) As CustomProperty
        Get
            'Similar to Item, but instead of indexing access by name
            Dim index As Integer = 0
            For Each p As CustomProperty In Me.List
                If p.Name = name Then
                    Return CType(List.Item(index), CustomProperty)
                End If
                index = index + 1
            Next
            Return Nothing
        End Get
        Set(value As CustomProperty)
            'Set a property given a name
            Dim index As Integer = 0
            For Each p As CustomProperty In List
                If p.Name = name Then
                    List.Item(index) = value
                    ' Leaving at once avoids advancing the enumerator after the indexed assignment
                    ' has modified the list.
                    Exit Property
                End If
                index = index + 1
            Next
        End Set
    End Property


#Region "Implements Interface ICustomTypeDescriptor"
    ''' <summary>
    ''' Passing True tells TypeDescriptor to ignore this class's ICustomTypeDescriptor
    ''' implementation, so it reads reflected metadata instead of calling back into these methods.
    ''' </summary>
    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Overloads Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Overloads Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' The result keeps list order and leaves out hidden entries; for example, three entries with
    ''' the second not visible yield two descriptors. The attributes given are passed on to each
    ''' descriptor.
    ''' </summary>
    Public Overloads Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim properties As New List(Of System.ComponentModel.PropertyDescriptor)()

        For i As Integer = 0 To Me.Count - 1
            Dim oProp As CustomProperty = Me.Item(i)

            If oProp.Visible Then
                properties.Add(New CustomPropertyDescriptor(oProp, attributes))
            End If
        Next

        Dim toReturn As New PropertyDescriptorCollection(properties.ToArray)

        Return toReturn
    End Function

    ''' <summary>
    ''' Without attributes, the result is the class's reflected public properties rather than the
    ''' list entries.
    ''' </summary>
    Public Overloads Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return TypeDescriptor.GetProperties(Me, True)
    End Function

    ''' <summary>
    ''' The collection is reported as the owner for every descriptor.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
#End Region

End Class
