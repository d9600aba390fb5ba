' Describes one named, typed zone property with a category, default value and description, the
' kind of item returned by LayoutZone.GetExtendedPropertyDescriptors.
Option Explicit On
Option Strict On


Public Class LayoutZoneProperty
    Public Name As String = ""
    Public DisplayName As String = ""
    Public PropertyType As Type
    Public DefaultValue As Object
    Public Category As String = ""
    Public Description As String = ""

    ''' <summary>
    ''' Uses Name as the DisplayName too; the other constructor takes a separate display name.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Category As String, ByVal Type As Type, ByVal DefaultValue As Object, ByVal Description As String)
        Me.Name = Name
        Me.DisplayName = Name
        Me.Category = Category
        Me.PropertyType = Type
        Me.DefaultValue = DefaultValue
        Me.Description = Description
    End Sub

    Public Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal Category As String, ByVal Type As Type, ByVal DefaultValue As Object, ByVal Description As String)
        Me.Name = Name
        Me.DisplayName = DisplayName
        Me.Category = Category
        Me.PropertyType = Type
        Me.DefaultValue = DefaultValue
        Me.Description = Description
    End Sub

End Class
