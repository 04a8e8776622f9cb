''' <summary>
''' The code opens the folder browser on its own after some choices. While the returned timer
''' runs, any window but the main one is closed with Cancel, as a user would close it.
''' </summary>
Friend Module Dialogs
    Function CancelDialogs() As Timer
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If Not TypeOf f Is frmMain Then f.DialogResult = DialogResult.Cancel
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function
End Module
