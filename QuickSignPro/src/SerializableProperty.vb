' A named property value with a string payload and an extra list of strings.
Option Strict On

Imports System.Collections.Generic

Public Class SerializableProperty
   Public PropertyName As String = ""
   Public PropertyData As String = ""
   Private mPropertyList As New List(Of String)

   Public Property PropertyList() As List(Of String)
      Get
         Return mPropertyList
      End Get
      Set(ByVal value As List(Of String))
         mPropertyList = value
      End Set
   End Property

   ''' <summary>
   ''' Only PropertyName and PropertyData are compared, case-sensitively, so entries whose
   ''' PropertyList differs still count as equal.
   ''' </summary>
   Public Overrides Function Equals(ByVal obj As Object) As Boolean
      Dim sp As SerializableProperty = DirectCast(obj, SerializableProperty)
      If PropertyName.Equals(sp.PropertyName) = False Then
         Return False
      End If
      If PropertyData.Equals(sp.PropertyData) = False Then
         Return False
      End If
      Return True
   End Function

End Class
