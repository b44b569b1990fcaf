' Draws clock hands as filled polygons onto a caller's Graphics, with a drop shadow and optional
' mirrored motion. Each Hand turns its polar outline into screen points from the centre, radius
' and elapsed ticks. Draw paints every shadow, then every hand. When FollowSystemTime is on, a
' timer refreshes the time and raises UpdateAvailable; the owner must then call Draw, since
' nothing here repaints.
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class Clox0r
    Private _PreDraw As New GraphicsPath
    Public Event UpdateAvailable()


    ''' <summary>
    ''' Radians per second: a full turn of 2π spread over 60, 3600 and 43200 seconds.
    ''' </summary>
    Const HAND_SPEED_SECOND As Double = 0.1047197551
    Const HAND_SPEED_MINUTE As Double = 0.0017453292516666668
    Const HAND_SPEED_HOUR As Double = 0.00014544410430555557
    ''' <summary>
    ''' Turns a hand's width argument into its base radius as a fraction of the clock radius: width
    ''' 1 gives 0.07, width 0.4 gives 0.028.
    ''' </summary>
    Const WIDTH_TO_LENGTH_RATIO As Double = 0.07
    Const SIX_HOUR_ADJUST As Double = PI

    Const HAND_INDEX_HOUR As Integer = 0
    Const HAND_INDEX_MINUTE As Integer = 1
    Const HAND_INDEX_SECOND As Integer = 2

    Protected Class Hand
        Private _Length As Double
        Private _Outline As PointF() = Nothing
        Private _GPath As GraphicsPath
        Private _DrawBrush As Brush
        Private _Speed As Double

        Public Sub New(ByVal length As Double, ByVal width As Double, ByVal speed As Double)
            _Length = length
            _Speed = speed
            _DrawBrush = Brushes.Black

            Dim half_width As Double = WIDTH_TO_LENGTH_RATIO * width

            ' Each vertex is (angle offset from the hand's direction, fraction of its length): the
            ' tip at full length, then five base points sweeping from a quarter to three quarters
            ' of a turn, a rounded tail behind the pivot.
            _Outline = New PointF() {
                New PointF(0, 1),
                New PointF(PI / 2, half_width),
                New PointF(3 * PI / 4, half_width),
                New PointF(PI, half_width),
                New PointF(5 * PI / 4, half_width),
                New PointF(3 * PI / 2, half_width)
            }
        End Sub

        Public Property Drawbrush() As Brush
            Get
                Return _DrawBrush
            End Get
            Set(b As Brush)
                _DrawBrush = b
            End Set
        End Property

        Public Function Outline(pos As Point, ByVal radius As Double, ByVal ticks As Long) As PointF()
            Dim outline_length As Integer = _Outline.GetUpperBound(0)
            Dim realized_outline(outline_length) As PointF

            Dim time_adjustment As Double
            ' At zero ticks the angle is -π, so sin 0 and cos -1 put the tip at (pos.X, pos.Y -
            ' length), twelve o'clock. A second hand at 15 s gives -3π/2, putting the tip to the
            ' right. The negation makes time run clockwise.
            time_adjustment = SIX_HOUR_ADJUST + _Speed * (ticks / TimeSpan.TicksPerSecond)

            For vertex As Integer = 0 To outline_length
                Dim length As Single = _Outline(vertex).Y * _Length * radius
                Dim offset As Single = -(time_adjustment + _Outline(vertex).X)
                realized_outline(vertex) = New PointF(pos.X + Sin(offset) * length, pos.Y + Cos(offset) * length)
            Next

            Return realized_outline
        End Function
    End Class

    Private _Location As New Point
    Private _Time As New TimeSpan
    Private _ShadowDisplacement As New Size

    Private _Radius As Integer = 0
    Private _FollowingSystemTime As Boolean = False
    Private _CheckInterval As Integer = 100
    Private _ShowSeconds As Boolean = True
    Private _Reflected As Boolean = False
    Private _Hands(HAND_INDEX_SECOND) As Hand
    Private WithEvents _InternalTimer As Timer

    Public Sub New(ByVal position As Point, ByVal radius As Integer, Optional ByVal showSeconds As Boolean = True)
        _Location = position
        _Radius = radius
        _ShowSeconds = showSeconds

        InitClock()
    End Sub

    Public Sub New(ByVal posRect As Rectangle, Optional ByVal showSeconds As Boolean = True)
        ' A 101 by 80 rectangle at the origin gives centre (50, 40) and radius 80 \ 2 - 1 = 39.
        _Location = New Point(posRect.Left + (posRect.Width \ 2), posRect.Top + (posRect.Height \ 2))
        _Radius = Math.Min(posRect.Width, posRect.Height) \ 2 - 1
        _ShowSeconds = showSeconds

        InitClock()
    End Sub

    Private Sub InitClock()
        _Time = New TimeSpan(0)

        'Create the clock hands
        _Hands(HAND_INDEX_HOUR) = New Hand(0.75, 1, HAND_SPEED_HOUR)
        _Hands(HAND_INDEX_MINUTE) = New Hand(1, 1, HAND_SPEED_MINUTE)
        If _ShowSeconds Then
            _Hands(HAND_INDEX_SECOND) = New Hand(1, 0.4, HAND_SPEED_SECOND)
        Else
            ' Leaves only hour and minute hands, so Draw, looping to the upper bound, renders two.
            ReDim Preserve _Hands(HAND_INDEX_MINUTE)
        End If

        ' The Readonly brushes below are field initialisers, already set when this runs.
        SetHandColors(HAND_BRUSH_HOUR, HAND_BRUSH_MINUTE, HAND_BRUSH_SECOND)
    End Sub

    Public Sub SetHandColors(ByVal hour As Brush, ByVal minute As Brush, ByVal second As Brush)
        _Hands(HAND_INDEX_HOUR).Drawbrush = hour
        _Hands(HAND_INDEX_MINUTE).Drawbrush = minute
        ' Index 2 exists only when seconds are shown.
        If _ShowSeconds Then _Hands(HAND_INDEX_SECOND).Drawbrush = second
    End Sub

    Readonly HAND_BRUSH_HOUR As Brush = Brushes.Red
    Readonly HAND_BRUSH_MINUTE As Brush = Brushes.Blue
    Readonly HAND_BRUSH_SECOND As Brush = Brushes.Green
    Readonly HAND_BRUSH_SHADOW As Brush = Brushes.DarkGray
    Public Sub Draw(ByVal surface As Graphics)
        Dim bound As Integer = _Hands.GetUpperBound(0)
        Dim vertex_array(bound)() As PointF


        Dim timeToDraw As TimeSpan
        ' Negated ticks mirror the motion: three o'clock's hour hand points to nine.
        If _Reflected Then
            timeToDraw = New TimeSpan(-_Time.Ticks)
        Else
            timeToDraw = _Time
        End If

        For n As Integer = 0 To bound
            vertex_array(n) = _Hands(n).Outline(_Location, _Radius, timeToDraw.Ticks)
        Next

        If Not IsNothing(_ShadowDisplacement) Then
            For hands As Integer = 0 To bound
                Dim bound_vertex As Integer = vertex_array(hands).GetUpperBound(0)
                Dim shadow(bound_vertex) As PointF
                ' The offset is applied to a copy so the hand keeps its vertices; all shadows
                ' precede all hands, so none covers a hand.
                vertex_array(hands).CopyTo(shadow, 0)
                For n As Integer = 0 To bound_vertex
                    shadow(n).X += _ShadowDisplacement.Width
                    shadow(n).Y += _ShadowDisplacement.Height
                Next
                surface.FillPolygon(HAND_BRUSH_SHADOW, shadow)
            Next
        End If

        ' The second hand lands over the minute hand, which lands over the hour hand.
        For n As Integer = 0 To bound
            surface.FillPolygon(_Hands(n).Drawbrush, vertex_array(n))
        Next
    End Sub


    Public Property Shadow() As Size
        Get
            Return _ShadowDisplacement
        End Get
        Set(siz As Size)
            _ShadowDisplacement = siz
        End Set
    End Property

    Public Property Time() As TimeSpan
        Get
            Return _Time
        End Get
        Set(span As TimeSpan)
            _Time = span
            ' Stops the timer so the next tick cannot overwrite the time just set.
            FollowSystemTime = False
        End Set
    End Property

    Public Property CheckInterval() As Integer
        Get
            Return _CheckInterval
        End Get
        Set(value As Integer)
            _CheckInterval = value
        End Set
    End Property

    Public Property FollowSystemTime() As Boolean
        Get
            Return _FollowingSystemTime
        End Get
        Set(value As Boolean)
            _FollowingSystemTime = value

            If _FollowingSystemTime Then
                ' A fresh timer is made on each switch-on, so a changed CheckInterval applies only
                ' then; the WithEvents assignment hooks CheckTime to it.
                If Not IsNothing(_InternalTimer) Then _InternalTimer.Dispose()
                _InternalTimer = New Timer
                _InternalTimer.Interval = _CheckInterval
                _InternalTimer.Start()
            Else
                If Not IsNothing(_InternalTimer) Then
                    _InternalTimer.Stop()
                    _InternalTimer.Dispose()
                End If
            End If
        End Set
    End Property

    Public Property Reflected() As Boolean
        Get
            Return _Reflected
        End Get
        Set(value As Boolean)
            _Reflected = value
        End Set
    End Property

    Private Sub CheckTime(sender As Object, e As EventArgs) Handles _InternalTimer.Tick
        Dim newSpan As TimeSpan = Now.TimeOfDay

        ' Updates only when the seconds component changes, keeping whole seconds: 13:45:07.62
        ' becomes 49507 s, so hands step once a second.
        If newSpan.Seconds <> _Time.Seconds Then
            _Time = TimeSpan.FromSeconds(newSpan.Ticks \ TimeSpan.TicksPerSecond)
            RaiseEvent UpdateAvailable()
        End If
    End Sub
End Class
