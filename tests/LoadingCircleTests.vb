''' <summary>
''' Draws a 97×97 red-on-white spinner into a bitmap and reads one pixel partway along each of its
''' 12 spokes. The drawing test expects exactly one pure red sample, no white sample, and white
''' everywhere more than 37 pixels from the centre. The turning test compares which sample is red
''' before and after switching Active, pumping messages through WaitDialogTests.PumpUntil so the
''' timer can tick.
''' </summary>
Public Class LoadingCircleTests
    Private Shared Function NewSpinner() As LoadingCircle
        Return New LoadingCircle With {.Size = New Size(97, 97), .BackColor = Color.White, .Color = Color.Red, .RotationSpeed = 20}
    End Function

    Private Shared Function Draw(ByVal spinner As LoadingCircle) As Bitmap
        Dim picture As New Bitmap(97, 97)
        spinner.DrawToBitmap(picture, New Rectangle(0, 0, 97, 97))
        Return picture
    End Function

    ' The colour at the middle of each of the 12 spokes, clockwise from the top.
    Private Shared Function SpokeColours(ByVal picture As Bitmap) As List(Of Integer)
        ' Radius 26 lies between the preset's inner radius 17 and outer radius 35. 48.5 is half
        ' the 97-pixel width, and spoke k lies k·30° clockwise from the top.
        Return Enumerable.Range(0, 12).Select(Function(spoke) picture.GetPixel(CInt(48.5 + 26 * Math.Sin(spoke * Math.PI / 6)), CInt(48.5 - 26 * Math.Cos(spoke * Math.PI / 6))).ToArgb()).ToList()
    End Function

    <Fact>
    Public Sub Drawn_LeadingSpokeInColour_OthersFading_NothingBeyondOuterRadius()
        Using spinner = NewSpinner(), picture = Draw(spinner)
            Dim colours = SpokeColours(picture)
            Assert.Single(colours, Color.Red.ToArgb())
            Assert.DoesNotContain(Color.White.ToArgb(), colours)
            For x As Integer = 0 To 96
                For y As Integer = 0 To 96
                    If Math.Sqrt((x - 48) ^ 2 + (y - 48) ^ 2) > 37 Then Assert.Equal(Color.White.ToArgb(), picture.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LeadingSpoke_MovesOnWhileActive_AndStandsStillWhenNot()
        Using spinner = NewSpinner()
            Dim leading = Function() SpokeColours(Draw(spinner)).IndexOf(Color.Red.ToArgb())
            Dim before = leading()
            spinner.Active = True
            WaitDialogTests.PumpUntil(Function() leading() <> before)
            Assert.NotEqual(before, leading())
            spinner.Active = False
            before = leading()
            ' Here PumpUntil is expected to run its full second without the condition holding,
            ' about fifty 20 ms intervals, while the leader stays put.
            WaitDialogTests.PumpUntil(Function() leading() <> before)
            Assert.Equal(before, leading())
        End Using
    End Sub
End Class
