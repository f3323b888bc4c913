''' <summary>
''' Drives the progress window from the copy thread or the UI thread. The window runs on a thread
''' of its own and shows, on its timer, the latest text and value left here, so no call waits on it.
''' </summary>
Module ProgressScreenMethods

    Friend msProgressText As String = ""
    Friend miProgressValue As Integer = 0
    Friend miProgressMax As Integer = 100

    Private moProgressScreen As ProgressScreen = Nothing
    Private ReadOnly moLock As New Object

    Public Sub ProgressUpdateMax(ByVal i_iMax As Integer)
        miProgressMax = i_iMax
        ProgressOpen()
    End Sub

    Public Sub ProgressUpdateValue(ByVal i_iValue As Integer)
        miProgressValue = i_iValue
        ProgressOpen()
    End Sub

    Public Sub ProgressUpdateText(ByVal i_sText As String)
        msProgressText = i_sText
        ProgressOpen()
    End Sub

    ''' <summary>
    ''' Closes the window if one is open; else does nothing.
    ''' </summary>
    Public Sub ProgressClose()
        SyncLock moLock
            If (moProgressScreen IsNot Nothing) Then
                moProgressScreen.mbClose = True
                moProgressScreen = Nothing
            End If
        End SyncLock
    End Sub

    Private Sub ProgressOpen()
        SyncLock moLock
            If (moProgressScreen Is Nothing) Then
                moProgressScreen = New ProgressScreen
                Dim oThread As New Threading.Thread(AddressOf moProgressScreen.Run)
                oThread.IsBackground = True
                oThread.SetApartmentState(Threading.ApartmentState.STA)
                oThread.Start()
            End If
        End SyncLock
    End Sub

End Module
