' Part of the stand-in for OpenNETCF.Desktop.Communication (see RAPI.vb): it watches the folder
' named by RAPI_DEVICE_DIR and raises Active when it appears (or is there at start) and Listen when
' it goes.
Imports System.IO
Imports System.Threading

Public Class ActiveSync

    ''' <summary>A terminal is connected.</summary>
    Public Event Active()
    ''' <summary>No terminal is connected; waiting for one.</summary>
    Public Event Listen()

    Private ReadOnly moTimer As Timer
    Private ReadOnly moLock As New Object
    Private mbPresent As Boolean = False

    Friend Sub New()
        moTimer = New Timer(AddressOf Watch, Nothing, 500, 500)
    End Sub

    Friend Sub StopWatching()
        moTimer.Dispose()
    End Sub

    Private Sub Watch(ByVal state As Object)
        Dim bPresent As Boolean = Directory.Exists(RAPI.DeviceRoot())
        SyncLock moLock
            If (bPresent = mbPresent) Then
                Exit Sub
            End If
            mbPresent = bPresent
        End SyncLock
        If (bPresent) Then
            RaiseEvent Active()
        Else
            RaiseEvent Listen()
        End If
    End Sub

End Class
