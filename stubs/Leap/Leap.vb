' Stand-in for the Leap Motion SDK's C# API, which is not to be had here: a device, so a plain
' stand-in with only the members that MainWindow.Update calls, under the SDK's own names.
' No device is attached, so every frame holds no fingers, as the SDK's frames do then.

Public Class Controller
    Public Function Frame() As Frame
        Return New Frame()
    End Function
End Class

Public Class Frame
    Public ReadOnly Property Fingers As New List(Of Finger)
    ' With no device the box has no size.
    Public ReadOnly Property InteractionBox As New InteractionBox(New Vector(0, 0, 0), 0, 0, 0)
End Class

Public Class Finger
    Public Property TipPosition As Vector
End Class

Public Structure Vector
    Public x As Single
    Public y As Single
    Public z As Single

    Public Sub New(x As Single, y As Single, z As Single)
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
End Structure

Public Class InteractionBox
    Private ReadOnly center As Vector
    Private ReadOnly width As Single
    Private ReadOnly height As Single
    Private ReadOnly depth As Single

    Public Sub New(center As Vector, width As Single, height As Single, depth As Single)
        Me.center = center
        Me.width = width
        Me.height = height
        Me.depth = depth
    End Sub

    ' Maps a point in the box to 0..1 on each axis, from the box's centre and size; a point
    ' outside the box is clamped to its nearest face.
    Public Function NormalizePoint(position As Vector) As Vector
        Return New Vector(Normalize(position.x, center.x, width), Normalize(position.y, center.y, height), Normalize(position.z, center.z, depth))
    End Function

    Private Shared Function Normalize(value As Single, middle As Single, size As Single) As Single
        Return Math.Min(1.0F, Math.Max(0.0F, (value - middle) / size + 0.5F))
    End Function
End Class
