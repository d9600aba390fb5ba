Imports UMD.HCIL.Piccolo
Imports EvlaLia

''' <summary>
''' Base of the shapes placed on the layout designer canvas. It holds the canvas node, the
''' property sheet and the name, and reports moves and resizes through SizeorLocationChangeHandler.
''' </summary>
Public MustInherit Class NodeContainer
    Public Delegate Sub SizeorLocationChangeDelegate(ByVal nc As NodeContainer, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)

    ''' <summary>
    ''' Set by the designer; Nothing means moves and resizes are not reported.
    ''' </summary>
    Public SizeorLocationChangeHandler As SizeorLocationChangeDelegate

    Protected mProperties As PropNCBase
    Protected mName As String
    Protected mPNode As PNode

    ''' <summary>
    ''' The name is the first free "baseName N" among the canvas nodes of type t.
    ''' </summary>
    Public Sub New(ByVal t As Type, ByVal parentCanvas As PCanvas, ByVal baseName As String)
        mName = NodeNameGenerator.GenerateName(parentCanvas, t, baseName)
    End Sub

    Public ReadOnly Property Node() As PNode
        Get
            Return mPNode
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property

    Public ReadOnly Property PropertyObject() As PropNCBase
        Get
            Return mProperties
        End Get
    End Property

    Protected Sub DefaultTransformChangeHandler()
        ReportSizeorLocation()
    End Sub

    Protected Sub DefaultBoundsChangedHandler()
        ReportSizeorLocation()
    End Sub

    ''' <summary>
    ''' Passes the node's place in layout units: X and Y include the offset a move leaves.
    ''' </summary>
    Private Sub ReportSizeorLocation()
        If IsNothing(SizeorLocationChangeHandler) OrElse IsNothing(mPNode) Then Return
        SizeorLocationChangeHandler(Me, mPNode.X + mPNode.OffsetX, mPNode.Y + mPNode.OffsetY, mPNode.Width, mPNode.Height)
    End Sub

    Public MustOverride Function CreateCanvasNode(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer) As PNode
    Public MustOverride Sub UpdateProperty(ByVal displayName As String, ByVal newval As Object)
    Public MustOverride Function MakeSerializableNode() As SerializableNode
    Public MustOverride Function CreateLayoutZone() As LayoutZone
End Class
