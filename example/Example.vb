''' <summary>
''' Opens a form, covers it with a WaitDialog while simulated work runs off the UI thread, and
''' closes the overlay from that thread when the work is done.
''' </summary>
Module Example
    Sub Main()
        Dim form As New Form With {.Text = "WaitDialog example", .ClientSize = New Size(742, 481)}
        Dim dialog As New WaitDialog(form)
        AddHandler form.Shown, Sub()
                                   dialog.Activate()
                                   Dim work As New Threading.Thread(Sub()
                                                                       Threading.Thread.Sleep(3000)
                                                                       dialog.Deactivate()
                                                                   End Sub)
                                   work.Start()
                               End Sub
        Application.Run(form)
    End Sub
End Module
