' Holds one node's type strings, its left, top, width and height as Single values that start at 0,
' and a list of SerializableProperty entries, all through plain read/write properties that store
' whatever they are given without checks.
Option Strict On
Imports System.Collections.Generic

Public Class SerializableNode

   Private mNCTypeString As String
   Private mPropNCTypeString As String
   Private mLeftX As Single = 0F
   Private mTopY As Single = 0F
   Private mWidth As Single = 0F
   Private mHeight As Single = 0F
   ''' <summary>
   ''' Starts as Nothing, unlike the other fields, so NCProperties returns Nothing until a list is
   ''' assigned.
   ''' </summary>
   Private mNCProperties As List(Of SerializableProperty)

   Public Property NCTypeString() As String
      Get
         Return mNCTypeString
      End Get
      Set(ByVal value As String)
         mNCTypeString = value
      End Set
   End Property

   Public Property PropNCTypeString() As String
      Get
         Return mPropNCTypeString
      End Get
      Set(ByVal value As String)
         mPropNCTypeString = value
      End Set
   End Property

   Public Property LeftX() As Single
      Get
         Return mLeftX
      End Get
      Set(ByVal value As Single)
         mLeftX = value
      End Set
   End Property

   Public Property TopY() As Single
      Get
         Return mTopY
      End Get
      Set(ByVal value As Single)
         mTopY = value
      End Set
   End Property

   Public Property Width() As Single
      Get
         Return mWidth
      End Get
      Set(ByVal value As Single)
         mWidth = value
      End Set
   End Property

   Public Property Height() As Single
      Get
         Return mHeight
      End Get
      Set(ByVal value As Single)
         mHeight = value
      End Set
   End Property

   ''' <summary>
   ''' The setter keeps the caller's list reference, so later changes to that list show through
   ''' here.
   ''' </summary>
   Public Property NCProperties() As List(Of SerializableProperty)
      Get
         Return mNCProperties
      End Get
      Set(ByVal value As List(Of SerializableProperty))
         mNCProperties = value
      End Set
   End Property

End Class
