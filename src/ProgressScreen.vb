Public Class ProgressScreen

    ''' <summary>
    ''' Set by ProgressClose from any thread; the window closes itself on its own thread.
    ''' </summary>
    Friend mbClose As Boolean = False

    Friend Sub Run()
        Application.Run(Me)
    End Sub

    Private Sub ProgressScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If (mbClose = True) Then
            Timer1.Enabled = False
            Me.Close()
            Exit Sub
        End If

        ' ProcessTempDir passes values up to its maximum + 1, so the value is held within the bar.
        lblText.Text = msProgressText
        ProgressBar1.Maximum = Math.Max(miProgressMax, 1)
        ProgressBar1.Value = Math.Max(0, Math.Min(miProgressValue, ProgressBar1.Maximum))
    End Sub
End Class
