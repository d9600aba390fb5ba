' Groups layout zones under one GroupID and finds the zone drawn on top, meaning the one with the
' largest LayerNumber, in a single pass over the zone list.
Option Strict On

<Serializable()> _
Public Class LayoutGroup

    Public GroupID As String = ""
    Public Zones As New List(Of LayoutZone)

    Public Function GetTopMostZone() As LayoutZone
        'returns the zone with the highest value for LayerNumber in this group
        Return GetZoneWithHighestLayer()
    End Function

    Private Function GetZoneWithHighestLayer() As LayoutZone
        If Zones Is Nothing Then
            Return Nothing
        End If

        Dim maxlayer As Integer = 0
        Dim maxz As LayoutZone = Nothing

        For Each z As LayoutZone In Zones
            If Not (z Is Nothing) Then
                ' The search starts at 0 and compares with >=, so ties go to the later zone. For
                ' example, layers 2, 5, 5 return the third zone. Nothing entries are skipped, and
                ' a zone with a negative LayerNumber never wins, so an empty list or all-negative
                ' layers give Nothing.
                If z.LayerNumber >= maxlayer Then
                    maxlayer = z.LayerNumber
                    maxz = z
                End If
            End If
        Next

        Return maxz

    End Function

End Class
