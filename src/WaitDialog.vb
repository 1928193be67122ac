''' <summary>
''' Overlays a host control with a transparent panel that shows the centred Loading indicator until
''' Deactivate runs or an optional timeout elapses. An Activate variant attaches the panel to the
''' host held in m_Sender, stretches it over the host's display area, then sizes and starts the
''' indicator. Refresh keeps the panel fitted and the indicator centred whenever the host raises
''' SizeChanged. Deactivate is called directly or by the timer's Tick; it hides and disposes the
''' panel, and the Disposed handler then disposes Loading. Most members swallow exceptions, so a
''' failure leaves the overlay in whatever state it reached.
''' </summary>
Public Class WaitDialog
    Private WithEvents m_Sender As Control
    Private WithEvents m_Timer As Timer

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' The host is kept in m_Sender so that its SizeChanged event drives Refresh; the radii set
    ''' here are overridden by whichever Activate variant runs later.
    ''' </summary>
    Sub New(ByRef sender As Control)
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            m_Sender = sender
            ' Transparent back colour support works with CreateParams and the empty
            ' OnPaintBackground so that the host's content stays visible beneath the indicator.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            With Me.Loading
                .SpokeThickness = 8
                .InnerCircleRadius = 18
                .OuterCircleRadius = 35
            End With
        Catch ex As Exception

        End Try
    End Sub
    'ParentForm could be retrieved by'Me.ParentForm
    'sender is set the form.
    Public Sub Activate(Optional ByVal TimeOut As Integer = 0)
        Try
            ' If the panel is not yet inside a form, it is added to the host's controls; if it is,
            ' the containing form becomes the host, and because m_Sender is WithEvents the
            ' SizeChanged handler follows the new host.
            If Me.ParentForm Is Nothing Then
                m_Sender.Controls.Add(Me)
            Else
                m_Sender = Me.ParentForm
            End If

            ' Covers the host's client area from its corner, and BringToFront places the panel
            ' above sibling controls.
            Me.Size = m_Sender.DisplayRectangle.Size
            Me.Location = New Point(0, 0)
            Me.BringToFront()
            With Me.Loading
                .SpokeThickness = 8
                .InnerCircleRadius = 18
                .OuterCircleRadius = 34
                .Active = True
                ' Centres the indicator: on an 800 by 600 panel, a 100 by 100 indicator goes to
                ' 350, 250.
                .Location = New Point(CInt(Me.Width / 2 - Me.Loading.Width / 2), CInt(Me.Height / 2 - Me.Loading.Height / 2))
            End With
            ' A positive TimeOut, in milliseconds, replaces any earlier timer so only the newest
            ' one schedules Deactivate; zero or less leaves the overlay up until Deactivate is
            ' called.
            If TimeOut > 0 Then
                If m_Timer IsNot Nothing Then m_Timer.Dispose()
                m_Timer = New Timer
                m_Timer.Interval = TimeOut
                m_Timer.Start()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub ActivateMiddle(Optional ByVal TimeOut As Integer = 0)
        Try
            If Me.ParentForm Is Nothing Then
                m_Sender.Controls.Add(Me)
            Else
                m_Sender = Me.ParentForm
            End If

            Me.Size = m_Sender.DisplayRectangle.Size
            Me.Location = New Point(0, 0)
            Me.BringToFront()
            With Me.Loading
                ' Shrinks the indicator from its current size by 1.1, so 110 by 110 becomes 100 by
                ' 100, with smaller radii to match.
                .Size = New Size(CInt(Loading.DisplayRectangle.Width / 1.1), CInt(Loading.DisplayRectangle.Height / 1.1))
                .SpokeThickness = 7
                .InnerCircleRadius = 14
                .OuterCircleRadius = 27
                .Active = True
                .Location = New Point(CInt(Me.Width / 2 - Me.Loading.Width / 2), CInt(Me.Height / 2 - Me.Loading.Height / 2))
            End With
            If TimeOut > 0 Then
                If m_Timer IsNot Nothing Then m_Timer.Dispose()
                m_Timer = New Timer
                m_Timer.Interval = TimeOut
                m_Timer.Start()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Public Sub ActivateSmall(Optional ByVal TimeOut As Integer = 0)
        Try
            If Me.ParentForm Is Nothing Then
                m_Sender.Controls.Add(Me)
            Else
                m_Sender = Me.ParentForm
            End If

            Me.Size = m_Sender.DisplayRectangle.Size
            Me.Location = New Point(0, 0)
            Me.BringToFront()
            With Me.Loading
                ' Uses the same shrinking with a factor of 1.6, so 160 by 160 becomes 100 by 100.
                .Size = New Size(CInt(Loading.DisplayRectangle.Width / 1.6), CInt(Loading.DisplayRectangle.Height / 1.6))
                .SpokeThickness = 4
                .InnerCircleRadius = 9
                .OuterCircleRadius = 17
                .Active = True
                .Location = New Point(CInt(Me.Width / 2 - Me.Loading.Width / 2), CInt(Me.Height / 2 - Me.Loading.Height / 2))
            End With
            If TimeOut > 0 Then
                If m_Timer IsNot Nothing Then m_Timer.Dispose()
                m_Timer = New Timer
                m_Timer.Interval = TimeOut
                m_Timer.Start()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Public Sub Deactivate()
        Try
            If m_Timer IsNot Nothing Then
                m_Timer.Dispose()
            End If
            ' Hide and Dispose must run on the thread that owns the control, so calls from other
            ' threads are marshalled through Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(DirectCast(Sub()
                                         Me.Hide()
                                         Me.Dispose()
                                     End Sub, MethodInvoker))
            Else
                Me.Hide()
                Me.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Set ExStyle to WS_EX_TRANSPARENT
            Dim ExStyle As Integer = 32
            Dim cParams As CreateParams = MyBase.CreateParams
            cParams.ExStyle = ExStyle

            Return cParams
        End Get
    End Property


    ''' <summary>
    ''' Skipping background painting leaves what the parent drew visible through the panel.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Do nothing
    End Sub


    Public Overrides Sub Refresh()

        Try


            If Me.Loading IsNot Nothing Then
                With Me.Loading
                    ' Re-fits the panel to the host's new size and re-centres the indicator with
                    ' the same formula Activate uses.
                    Me.Size = m_Sender.DisplayRectangle.Size
                    .Location = New Point(CInt(Me.Width / 2 - Me.Loading.Width / 2), CInt(Me.Height / 2 - Me.Loading.Height / 2))
                End With
            End If
            ' Invalidating the parent's area under the panel, children included, makes the parent
            ' repaint what shows through.
            Me.Parent.Invalidate(New Rectangle(Me.Location, Me.Size), True)
        Catch
        End Try

    End Sub
    Public Sub OnParentSizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Sender.SizeChanged
        Try
            Me.Refresh()
        Catch
            'Ignore crashing
        End Try
    End Sub

    ''' <summary>
    ''' Stopping first prevents a second Tick before Deactivate disposes the timer, and Finally
    ''' still runs Deactivate if Stop throws.
    ''' </summary>
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        Try
            m_Timer.Stop()
        Catch ex As Exception

        Finally
            Me.Deactivate()
        End Try

    End Sub
    ''' <summary>
    ''' Raised by the Dispose in Deactivate, so the indicator is released together with the panel.
    ''' </summary>
    Private Sub WaitDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If Me.Loading IsNot Nothing Then
                Me.Loading.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
