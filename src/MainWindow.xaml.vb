' Loads thumbnail file names from forest.xml and fills ListBox1 with images that mirror and then
' restore themselves when the mouse enters them. It also draws a dot on paintCanvas for each
' fingertip in every rendered frame, using fingertips read from a Leap controller. When exactly
' one finger is seen, the system cursor jumps to that fingertip, so hovering a finger over a
' thumbnail starts its flip. Update is attached in the Loaded handler, so no fingertips are
' tracked before the window has loaded.
Imports Leap
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports System.Xml.Linq

Partial Public Class MainWindow : Inherits System.Windows.Window
    Const MOUSEEVENTF_LEFTDOWN As Integer = &H2
    ''' <summary>
    ''' With dx and dy at zero, this move event leaves the cursor where SetCursorPos put it.
    ''' </summary>
    Const MOUSEEVENTF_MOVE As Integer = &H1

    Private Declare Function SetCursorPos Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Boolean
    Private Declare Function apimouse_event Lib "user32" Alias "mouse_event" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer) As Boolean

    Dim leapController As New Leap.Controller
    ''' <summary>
    ''' One shared pen for every fingertip dot; the Loaded handler makes it a 20 by 20 ellipse.
    ''' </summary>
    Dim touchIndicator As New DrawingAttributes ' Ink.DrawingAttributes
    Dim touchPoint As StylusPoint
    Dim xmldoc As XElement
    Dim strb As New Storyboard
    Dim myImage As Image

    Dim tx As Double
    Dim ty As Double

    Dim x As Integer
    Dim y As Integer
    ''' <summary>
    ''' Fingertips are scaled to this fixed area, not to the window's actual size.
    ''' </summary>
    Dim windowWidth As Double = 1920
    Dim windowHeight As Double = 1080

    Private FingersCount As Integer

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Each 画像名 element's text is taken as a file name under Images/.
        xmldoc = XElement.Load("forest.xml")

        For Each el As XElement In xmldoc.Descendants("画像名")
            myImage = New Image()
            With myImage
                .Width = 320
                .Height = 240
                .Stretch = System.Windows.Media.Stretch.Uniform
                .Source = New BitmapImage(New Uri("Images/" & el.Value, UriKind.Relative))
            End With
            AddHandler myImage.MouseEnter, AddressOf AnimationTargetMouseEnter

            Me.ListBox1.Items.Add(myImage)
        Next

        ' Update then runs once for each frame WPF renders.
        AddHandler CompositionTarget.Rendering, AddressOf Update

        touchIndicator.Width = 20
        touchIndicator.Height = 20
        touchIndicator.StylusTip = StylusTip.Ellipse
    End Sub

    Sub AnimationTargetMouseEnter(ByVal mySender As Object, ByVal myArgs As MouseEventArgs)
        Dim element As Image
        Dim sb As New Storyboard
        Dim day As DoubleAnimation

        Dim daystr As DoubleAnimation

        Dim strt As New ScaleTransform(1, 1)

        element = mySender
        element.RenderTransformOrigin = New Point(0.5, 0.5)
        ' A new transform on every entry means re-entering an image mid-animation restarts it from
        ' scale 1.
        element.RenderTransform = strt

        '１つのStoryBoardでは並列でのアニメーションは不可
        '縮小アニメーション
        day = New DoubleAnimation
        day.Duration = TimeSpan.FromMilliseconds(300)
        day.From = 1
        ' Going from 1 to -1 mirrors the image horizontally.
        day.To = -1

        sb.Children.Add(day)
        Storyboard.SetTargetProperty(day, New PropertyPath("RenderTransform.ScaleX"))
        Storyboard.SetTarget(day, element)


        '拡大アニメーション

        daystr = New DoubleAnimation
        daystr.Duration = TimeSpan.FromMilliseconds(1000)
        ' The expand starts when the shrink ends, so the two run one after the other.
        daystr.BeginTime = TimeSpan.FromMilliseconds(300)
        daystr.From = -1
        daystr.To = 1

        sb.Children.Add(daystr)
        Storyboard.SetTargetProperty(daystr, New PropertyPath("RenderTransform.ScaleX"))
        Storyboard.SetTarget(daystr, element)

        sb.Begin()
    End Sub

    Sub Update(ByVal sender As Object, ByVal e As EventArgs)
        Dim frame As Leap.Frame = leapController.Frame()

        ' Strokes are cleared every frame, so only the current fingertips are shown.
        paintCanvas.Strokes.Clear()
        FingersCount = frame.Fingers.Count

        For Each finger As Finger In frame.Fingers
            ' Normalized coordinates run from 0 to 1 inside the interaction box. For example, a
            ' tip at x 0.25 and y 0.75 gives tx 480 and ty 1080 - 810 = 270.
            Dim tip As Leap.Vector = frame.InteractionBox.NormalizePoint(finger.TipPosition)
            ' The Leap's y grows upwards, the window's downwards.
            tx = tip.x * windowWidth
            ty = windowHeight - tip.y * windowHeight

            touchPoint = New StylusPoint(tx, ty)
            paintCanvas.Strokes.Add(New Stroke(New StylusPointCollection(New StylusPoint() {touchPoint}), touchIndicator))

            ' One finger moves the cursor; the move makes the image under it flip.
            If FingersCount = 1 Then
                x = CInt(tx)
                y = CInt(ty)
                SetCursorPos(x, y)
                apimouse_event(MOUSEEVENTF_MOVE, 0, 0, 0, 0)
            End If
        Next
    End Sub

End Class
