''' <summary>
''' Keeps an object's settings as a list of named entries, each holding either a text value or a
''' list of strings, and ties the object to the NodeContainer given at construction. Derived classes
''' seed entries in their constructors and expose typed properties that read and write through
''' GetProperty, SetProperty and their list counterparts, so this one list is the store behind every
''' property a derived class shows.
''' </summary>
Public MustInherit Class PropNCBase
    Private mContainer As NodeContainer

    Protected mPropertyList As New List(Of SerializableProperty)

    Public Sub New(ByVal nc As NodeContainer)
        Me.mContainer = nc
    End Sub

    ''' <summary>
    ''' Browsable(False) and XmlIgnore keep the container link out of the property grid and out of
    ''' XML serialization, so only the settings themselves are shown and saved.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property ParentNodeContainer() As NodeContainer
        Get
            Return Me.mContainer
        End Get
    End Property

    Public Overridable Sub SetPropertiesList(ByVal opts As List(Of SerializableProperty))
        ' Stores the caller's list reference itself, so every later get or set on this object
        ' reads and changes that same list.
        Me.mPropertyList = opts
    End Sub

    Public Overridable Function GetPropertiesList() As List(Of SerializableProperty)
        Return Me.mPropertyList
    End Function

    ''' <summary>
    ''' Linear search where the first entry with an equal name wins; a name with no entry gives ""
    ''' rather than an error.
    ''' </summary>
    Public Function GetProperty(ByVal Name As String) As String
        For Each prop As SerializableProperty In Me.mPropertyList
            If Name = prop.PropertyName Then
                Return prop.PropertyData
            End If
        Next
        Return ""
    End Function

    Public Function GetPropertyList(ByVal Name As String) As List(Of String)
        For Each prop As SerializableProperty In Me.mPropertyList
            If Name = prop.PropertyName Then
                Return prop.PropertyList
            End If
        Next
        ' A name with no entry gives a fresh empty list that is not added to the store, so changes
        ' made to it are not kept.
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Updates the first matching entry in place and appends a new entry only when no entry has the
    ''' name, so setting the same name again does not add a second entry.
    ''' </summary>
    Public Sub SetProperty(ByVal Name As String, ByVal Value As String)
        For Each prop As SerializableProperty In Me.mPropertyList
            If Name = prop.PropertyName Then
                prop.PropertyData = Value
                Exit Sub
            End If
        Next
        Dim newProp As New SerializableProperty
        With newProp
            .PropertyName = Name
            .PropertyData = Value
        End With
        Me.mPropertyList.Add(newProp)
    End Sub

    Public Sub SetPropertyList(ByVal Name As String, ByVal Value As List(Of String))
        For Each prop As SerializableProperty In Me.mPropertyList
            If Name = prop.PropertyName Then
                prop.PropertyList = Value
                Exit Sub
            End If
        Next
        Dim newProp As New SerializableProperty
        With newProp
            .PropertyName = Name
            .PropertyList = Value
        End With
        Me.mPropertyList.Add(newProp)
    End Sub

End Class
