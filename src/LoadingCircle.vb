Namespace MRG.Controls.UI
    ''' <summary>
    ''' A spinner: NumberSpoke spokes spread evenly round the centre, the leading one in Color and
    ''' the ones behind it fading. While Active, the leading spoke moves on one place clockwise
    ''' every RotationSpeed milliseconds.
    ''' </summary>
    Public Class LoadingCircle
        Inherits Control

        Public Enum StylePresets
            MacOSX
        End Enum

        ''' <summary>
        ''' A Windows Forms timer: its Tick runs on the UI thread through the message loop, so the
        ''' spinner only turns while messages are pumped. Active and RotationSpeed read and write
        ''' this timer directly, and the 100 ms interval holds until RotationSpeed is set.
        ''' </summary>
        Private WithEvents m_Timer As New Timer With {.Interval = 100}
        Private m_Color As Color = Color.DarkGray
        Private m_NumberSpoke As Integer
        Private m_SpokeThickness As Integer
        Private m_InnerCircleRadius As Integer
        Private m_OuterCircleRadius As Integer
        Private m_StylePreset As StylePresets
        ' Index of the leading spoke, counted clockwise from the top.
        Private m_Progress As Integer

        ''' <summary>
        ''' Double buffering keeps the spoke lines from flickering on each tick. ResizeRedraw
        ''' repaints the whole control on resize because every spoke is placed from the current
        ''' Width and Height. Setting the preset here gives NumberSpoke a nonzero value before the
        ''' first Tick, which divides by it.
        ''' </summary>
        Sub New()
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
            Me.StylePreset = StylePresets.MacOSX
        End Sub

        Public Property Active As Boolean
            Get
                Return m_Timer.Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Timer.Enabled = value
            End Set
        End Property

        Public Property RotationSpeed As Integer
            Get
                Return m_Timer.Interval
            End Get
            Set(ByVal value As Integer)
                m_Timer.Interval = value
            End Set
        End Property

        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
                Me.Invalidate()
            End Set
        End Property

        Public Property NumberSpoke As Integer
            Get
                Return m_NumberSpoke
            End Get
            Set(ByVal value As Integer)
                m_NumberSpoke = value
                Me.Invalidate()
            End Set
        End Property

        Public Property SpokeThickness As Integer
            Get
                Return m_SpokeThickness
            End Get
            Set(ByVal value As Integer)
                m_SpokeThickness = value
                Me.Invalidate()
            End Set
        End Property

        Public Property InnerCircleRadius As Integer
            Get
                Return m_InnerCircleRadius
            End Get
            Set(ByVal value As Integer)
                m_InnerCircleRadius = value
                Me.Invalidate()
            End Set
        End Property

        Public Property OuterCircleRadius As Integer
            Get
                Return m_OuterCircleRadius
            End Get
            Set(ByVal value As Integer)
                m_OuterCircleRadius = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Setting a preset sets the spoke settings to that style.
        ''' </summary>
        Public Property StylePreset As StylePresets
            Get
                Return m_StylePreset
            End Get
            Set(ByVal value As StylePresets)
                m_StylePreset = value
                ' MacOSX is the only preset. It goes through the public setters, so each of the
                ' four values also triggers a repaint.
                If value = StylePresets.MacOSX Then
                    Me.NumberSpoke = 12
                    Me.SpokeThickness = 8
                    Me.InnerCircleRadius = 17
                    Me.OuterCircleRadius = 35
                End If
            End Set
        End Property

        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            ' Mod wraps the leader back to the top: with 12 spokes, 11 becomes (11 + 1) Mod 12 =
            ' 0. A NumberSpoke of 0 here raises a division-by-zero error.
            m_Progress = (m_Progress + 1) Mod m_NumberSpoke
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The point at radius r on the spoke at angle a (radians, clockwise from the top).
            Dim at = Function(a As Double, r As Integer) New PointF(CSng(Me.Width / 2 + r * Math.Sin(a)), CSng(Me.Height / 2 - r * Math.Cos(a)))
            ' behind counts the spokes trailing the leader. With 12 spokes, m_Progress 3 and
            ' behind 1 give an angle of 2π·2/12 = π/3, the two o'clock position. m_Progress 0 and
            ' behind 1 give −π/6, eleven o'clock, because sine and cosine accept negative angles.
            For behind As Integer = 0 To m_NumberSpoke - 1
                Dim angle As Double = 2 * Math.PI * (m_Progress - behind) / m_NumberSpoke
                ' Alpha falls with distance from the leader and is computed as (255·(N − behind))
                ' \ N, because * binds tighter than \. With 12 spokes the leader gets 255, behind
                ' 6 gets 127 and behind 11 gets 21.
                Using spoke As New Pen(Color.FromArgb(255 * (m_NumberSpoke - behind) \ m_NumberSpoke, m_Color), m_SpokeThickness)
                    e.Graphics.DrawLine(spoke, at(angle, m_InnerCircleRadius), at(angle, m_OuterCircleRadius))
                End Using
            Next
            ' The base call raises the Paint event after the spokes are drawn, so Paint handlers
            ' draw on top of them.
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' Disposing stops the timer, so a closed spinner no longer ticks.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
