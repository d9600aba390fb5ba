''' <summary>
''' EvlaLia.CoordConvert on the System.Drawing.Size and Forms.Padding the template panels use.
''' LayoutPadding takes top, left, bottom, right; Padding takes left, top, right, bottom.
''' </summary>
Public Class CoordConvert
    Inherits EvlaLia.CoordConvert

    Public Sub New(ByVal original As Size, ByVal newsize As Size)
        MyBase.New(New LayoutSize(original.Width, original.Height), New LayoutSize(newsize.Width, newsize.Height))
    End Sub

    ''' <summary>
    ''' Every overload below converts its Padding through here, so this argument order is where the
    ''' two field orders are matched; swapping it would mix horizontal and vertical margins.
    ''' </summary>
    Private Shared Function ToLayout(ByVal p As Padding) As LayoutPadding
        Return New LayoutPadding(p.Top, p.Left, p.Bottom, p.Right)
    End Function

    ''' <summary>
    ''' Each overload only converts the margin. Because the argument is then a LayoutPadding, the
    ''' call goes to the base-class overload instead of calling itself again.
    ''' </summary>
    Public Overloads Function ConvertWidth(ByVal width As Integer, ByVal margin As Padding) As Integer
        Return ConvertWidth(width, ToLayout(margin))
    End Function

    Public Overloads Function ConvertHeight(ByVal height As Integer, ByVal margin As Padding) As Integer
        Return ConvertHeight(height, ToLayout(margin))
    End Function

    Public Overloads Function ConvertLeftX(ByVal X As Integer, ByVal margin As Padding) As Integer
        Return ConvertLeftX(X, ToLayout(margin))
    End Function

    Public Overloads Function ConvertTopY(ByVal Y As Integer, ByVal margin As Padding) As Integer
        Return ConvertTopY(Y, ToLayout(margin))
    End Function

    Public Overloads Function ConvertPadding(ByVal pad As Padding) As Padding
        ' The converted LayoutPadding is turned back into Padding order, so each side keeps its
        ' own field on the way in and out.
        Dim p As LayoutPadding = ConvertPadding(ToLayout(pad))
        Return New Padding(p.Left, p.Top, p.Right, p.Bottom)
    End Function
End Class
