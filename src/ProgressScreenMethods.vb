''' <summary>
''' Drives the progress window from the copy thread or the UI thread. The window lives on the UI
''' thread; a call from another thread is posted there, so the caller never waits on the window.
''' </summary>
Module ProgressScreenMethods

    Private moProgressScreen As ProgressScreen = Nothing

    Public Sub ProgressUpdateMax(ByVal i_iMax As Integer)
        OnUIThread(Sub() GetProgressScreen().ProgressBar1.Maximum = Math.Max(i_iMax, 1))
    End Sub

    Public Sub ProgressUpdateValue(ByVal i_iValue As Integer)
        OnUIThread(Sub()
                       ' ProcessTempDir passes values up to its maximum + 1, so the value is held within the bar.
                       Dim oBar As ProgressBar = GetProgressScreen().ProgressBar1
                       oBar.Value = Math.Max(oBar.Minimum, Math.Min(i_iValue, oBar.Maximum))
                   End Sub)
    End Sub

    Public Sub ProgressUpdateText(ByVal i_sText As String)
        OnUIThread(Sub() GetProgressScreen().lblText.Text = i_sText)
    End Sub

    ''' <summary>
    ''' Closes the window if one is open; else does nothing.
    ''' </summary>
    Public Sub ProgressClose()
        OnUIThread(Sub()
                       If (moProgressScreen IsNot Nothing) Then
                           moProgressScreen.Close()
                           moProgressScreen = Nothing
                       End If
                   End Sub)
    End Sub

    Private Function GetProgressScreen() As ProgressScreen
        If (moProgressScreen Is Nothing) Then
            moProgressScreen = New ProgressScreen
            moProgressScreen.Show()
        End If
        Return moProgressScreen
    End Function

    Private Sub OnUIThread(ByVal i_oAction As MethodInvoker)
        ' The program's own window, opened first, belongs to the UI thread.
        Dim oForm As Form = Application.OpenForms(0)
        If (oForm.InvokeRequired) Then
            oForm.BeginInvoke(i_oAction)
        Else
            i_oAction()
        End If
    End Sub

End Module
