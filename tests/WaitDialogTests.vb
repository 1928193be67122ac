<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test covers one of WaitDialog's jobs, on a real form as a caller uses it.
''' </summary>
Public Class WaitDialogTests
    Private Shared Function NewForm() As Form
        Return New Form With {.ClientSize = New Size(742, 481)}
    End Function

    ' Runs the form's messages until done() holds or a second has passed.
    Friend Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        ' The one-second cap means a condition that never holds costs one second, after which the
        ' caller's assertion decides. LoadingCircleTests relies on this to wait out a stopped
        ' spinner.
        Dim stopAt As Date = Date.Now.AddSeconds(1)
        While Not done() AndAlso Date.Now < stopAt
            ' DoEvents handles the messages queued on this thread, which lets Windows Forms timers
            ' tick and lets queued UI-thread work run while the test waits.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub Activate_CoversTheFormAndCentresAnActiveSpinner()
        Using form = NewForm()
            Dim dialog As New WaitDialog(form)
            dialog.Activate()
            Assert.Same(form, dialog.Parent)
            Assert.Equal(form.DisplayRectangle.Size, dialog.Size)
            Assert.Equal(New Point(322, 192), dialog.Loading.Location)
            Assert.True(dialog.Loading.Active)
        End Using
    End Sub

    <Fact>
    Public Sub ActivateMiddle_AndActivateSmall_ShrinkTheSpinnerAndCentreIt()
        Using form = NewForm()
            Dim middle As New WaitDialog(form)
            middle.ActivateMiddle()
            Assert.Equal(New Rectangle(327, 196, 88, 88), middle.Loading.Bounds)
            Dim small As New WaitDialog(form)
            small.ActivateSmall()
            Assert.Equal(New Rectangle(340, 210, 61, 61), small.Loading.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub TimeOut_ClosesTheOverlayByItself_AndNoTimeOutKeepsIt()
        Using form = NewForm()
            Dim timed As New WaitDialog(form)
            Dim untimed As New WaitDialog(form)
            timed.Activate(50)
            untimed.Activate()
            ' The 50 ms time-out should close the timed overlay within the pumping window, while
            ' the untimed overlay on the same form must stay open.
            PumpUntil(Function() timed.IsDisposed)
            Assert.True(timed.IsDisposed)
            Assert.False(untimed.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub Deactivate_FromAWorkerThread_DisposesOverlayAndStopsSpinner()
        Using form = NewForm()
            Dim dialog As New WaitDialog(form)
            dialog.Activate()
            ' The spinner is kept here because its state is checked after the overlay has been
            ' disposed.
            Dim spinner = dialog.Loading
            ' Showing the form creates its window handle before the worker thread calls
            ' Deactivate.
            form.Show()
            Dim worker As New Threading.Thread(AddressOf dialog.Deactivate)
            worker.Start()
            ' The loop ends when the worker has finished, or after one second, and messages keep
            ' being handled meanwhile.
            PumpUntil(Function() Not worker.IsAlive)
            Assert.True(dialog.IsDisposed)
            Assert.True(spinner.IsDisposed)
            Assert.False(spinner.Active)
        End Using
    End Sub

    <Fact>
    Public Sub ResizingTheForm_ResizesTheOverlayAndRecentresTheSpinner()
        Using form = NewForm()
            Dim dialog As New WaitDialog(form)
            dialog.Activate()
            form.ClientSize = New Size(400, 300)
            Assert.Equal(New Size(400, 300), dialog.Size)
            Assert.Equal(New Point(152, 102), dialog.Loading.Location)
        End Using
    End Sub

    <Fact>
    Public Sub DesignerPlacedDialog_TakesItsFormAsSender()
        Using form As New Form With {.ClientSize = New Size(300, 200)}
            ' This dialog is made without a form, as when it is placed in the designer. Adding it
            ' to the form's Controls alone must let Activate fill the 300×200 client area and
            ' follow later resizes.
            Dim dialog As New WaitDialog()
            form.Controls.Add(dialog)
            dialog.Activate()
            Assert.Equal(New Rectangle(0, 0, 300, 200), dialog.Bounds)
            form.ClientSize = New Size(400, 300)
            Assert.Equal(New Size(400, 300), dialog.Size)
        End Using
    End Sub
End Class
