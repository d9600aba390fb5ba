''' <summary>
''' Maps layout measurements from one overall size to another, using separate X and Y ratios fixed
''' at construction. Every conversion multiplies by a ratio and rounds to a whole number. The margin
''' overloads first move the value by a padding edge and then scale it. The private parameterless
''' constructor forces both sizes to be supplied, so the factors are set before any conversion.
''' </summary>
Public Class CoordConvert
  Private mOrigSize As LayoutSize
  Private mNewSize As LayoutSize
  Private mXScaleFactor As Double
  Private mYScaleFactor As Double
  Private Sub New()
  End Sub
  Public Sub New(ByVal original As LayoutSize, ByVal newsize As LayoutSize)
    mOrigSize = original
    mNewSize = newsize
    'compute the scale factor
    mXScaleFactor = Convert.ToDouble(mNewSize.Width) / Convert.ToDouble(mOrigSize.Width)
    mYScaleFactor = Convert.ToDouble(mNewSize.Height) / Convert.ToDouble(mOrigSize.Height)
  End Sub
  Public Function ConvertSize(ByVal original As LayoutSize) As LayoutSize
    Return Me.ConvertSize(original.Width, original.Height)
  End Function
  Public Function ConvertSize(ByVal Width As Integer, ByVal Height As Integer) As LayoutSize
    Dim np As New LayoutSize
    ' Math.Round with no mode rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. With a
    ' factor of 1.28, a width of 100 becomes 128.
    np.Width = CInt(Math.Round(Convert.ToDouble(Width) * mXScaleFactor, 0))
    np.Height = CInt(Math.Round(Convert.ToDouble(Height) * mYScaleFactor, 0))
    Return np
  End Function
  Public Function ConvertPoint(ByVal original As LayoutPoint) As LayoutPoint
    Return Me.ConvertPoint(original.X, original.Y)
  End Function
  Public Function ConvertPoint(ByVal X As Integer, ByVal Y As Integer) As LayoutPoint
    Dim np As New LayoutPoint
    np.X = CInt(Math.Round(Convert.ToDouble(X) * mXScaleFactor, 0))
    np.Y = CInt(Math.Round(Convert.ToDouble(Y) * mYScaleFactor, 0))
    Return np
  End Function
  Public Function ConvertWidth(ByVal width As Integer) As Integer
    Return CInt(Math.Round(Convert.ToDouble(width) * mXScaleFactor, 0))
  End Function
  Public Function ConvertHeight(ByVal height As Integer) As Integer
    Return CInt(Math.Round(Convert.ToDouble(height) * mYScaleFactor, 0))
  End Function
  Public Function ConvertX(ByVal X As Integer) As Integer
    Return CInt(Math.Round(Convert.ToDouble(X) * mXScaleFactor, 0))
  End Function
  Public Function ConvertY(ByVal Y As Integer) As Integer
    Return CInt(Math.Round(Convert.ToDouble(Y) * mYScaleFactor, 0))
  End Function
  'methods used when working with layout panels and predefined padding
  Public Function ConvertWidth(ByVal width As Integer, ByVal margin As LayoutPadding) As Integer
    ' Both side margins are removed before scaling: a width of 200 with margins of 10 and 10
    ' becomes 180, then 230 at a factor of 1.28.
    width = width - (margin.Left + margin.Right)
    Return CInt(Math.Round(Convert.ToDouble(width) * mXScaleFactor, 0))
  End Function
  Public Function ConvertHeight(ByVal height As Integer, ByVal margin As LayoutPadding) As Integer
    height = height - (margin.Top + margin.Bottom)
    Return CInt(Math.Round(Convert.ToDouble(height) * mYScaleFactor, 0))
  End Function
  Public Function ConvertLeftX(ByVal X As Integer, ByVal margin As LayoutPadding) As Integer
    X = X + margin.Left
    Return CInt(Math.Round(Convert.ToDouble(X) * mXScaleFactor, 0))
  End Function
  Public Function ConvertRightX(ByVal X As Integer, ByVal margin As LayoutPadding) As Integer
    X = X + margin.Right
    Return CInt(Math.Round(Convert.ToDouble(X) * mXScaleFactor, 0))
  End Function
  Public Function ConvertTopY(ByVal Y As Integer, ByVal margin As LayoutPadding) As Integer
    Y = Y + margin.Top
    Return CInt(Math.Round(Convert.ToDouble(Y) * mYScaleFactor, 0))
  End Function
  Public Function ConvertBottomY(ByVal Y As Integer, ByVal margin As LayoutPadding) As Integer
    ' The bottom margin is subtracted, the reverse of ConvertTopY, so Y 500 with a bottom margin
    ' of 20 becomes 480 before scaling.
    Y = Y - margin.Bottom
    Return CInt(Math.Round(Convert.ToDouble(Y) * mYScaleFactor, 0))
  End Function

  Public ReadOnly Property OriginalSize() As LayoutSize
    Get
      Return mOrigSize
    End Get
  End Property
  Public ReadOnly Property NewSize() As LayoutSize
    Get
      Return mNewSize
    End Get
  End Property
  Public ReadOnly Property XScaleFactor() As Double
    Get
      Return mXScaleFactor
    End Get
  End Property
  Public ReadOnly Property YScaleFactor() As Double
    Get
      Return mYScaleFactor
    End Get
  End Property

  Public Function ConvertPadding(ByVal pad As LayoutPadding) As LayoutPadding
    Dim newpad As New LayoutPadding
    ' Vertical edges use the Y factor and horizontal edges the X factor, so padding stretches with
    ' each axis on its own.
    newpad.Top = CInt(Math.Round(Convert.ToDouble(pad.Top) * mYScaleFactor, 0))
    newpad.Bottom = CInt(Math.Round(Convert.ToDouble(pad.Bottom) * mYScaleFactor, 0))
    newpad.Left = CInt(Math.Round(Convert.ToDouble(pad.Left) * mXScaleFactor, 0))
    newpad.Right = CInt(Math.Round(Convert.ToDouble(pad.Right) * mXScaleFactor, 0))
    Return newpad
  End Function

End Class
