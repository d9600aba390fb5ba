' Stores a rectangle as four Byte fields, defaulting to 0, 0, 100, 100, behind Integer properties.
' Copy returns a separate instance with the same values.
Imports System
Public Class PanelLocation
	Private mLeftX As Byte = 0
	Private mTopY As Byte = 0
	Private mWidth As Byte = 100
	Private mHeight As Byte = 100
	
	Public Sub New()
	End Sub
	
	Public Sub New(LeftX As Integer, TopY As Integer, Width As Integer, Height As Integer)
		' Integer arguments are narrowed to Byte on assignment, so a value below 0 or above 255
		' throws OverflowException. SetLocation and the property setters behave the same way.
		Me.mLeftX = LeftX
		Me.mTopY = TopY
		Me.mWidth = Width
		Me.mHeight = Height
	End Sub
	
	Public Sub SetLocation(LeftX As Integer, TopY As Integer, Width As Integer, Height As Integer)
		Me.mLeftX = LeftX
		Me.mTopY = TopY
		Me.mWidth = Width
		Me.mHeight = Height
	End Sub
	
	Public Property LeftX() As Integer
		Get
			Return Me.mLeftX
		End Get
		Set
			Me.mLeftX = Value
		End Set
	End Property
	Public Property TopY() As Integer
		Get
			Return Me.mTopY
		End Get
		Set
			Me.mTopY = Value
		End Set
	End Property
	Public Property Width() As Integer
		Get
			Return Me.mWidth
		End Get
		Set
			Me.mWidth = Value
		End Set
	End Property
	Public Property Height() As Integer
		Get
			Return Me.mHeight
		End Get
		Set
			Me.mHeight = Value
		End Set
	End Property
	
	Public Function Copy() As PanelLocation
		Dim p As New PanelLocation
		p.mLeftX = Me.mLeftX
		p.mTopY = Me.mTopY
		p.mWidth = Me.mWidth
		p.mHeight = Me.mHeight
		Return p
	End Function
End Class
