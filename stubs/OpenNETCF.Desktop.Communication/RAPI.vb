' Stand-in for OpenNETCF.Desktop.Communication, which reaches a Windows CE terminal through
' ActiveSync's RAPI DLLs and can't be had here. The terminal is a folder on this machine, named by
' the environment variable RAPI_DEVICE_DIR: it is connected while that folder exists, and a device
' path such as "\My Documents\a.csv" stands for the file "My Documents/a.csv" in it.
Imports System.IO

Public Class RAPI
    Implements IDisposable

    Private ReadOnly moActiveSync As New ActiveSync
    Private mbConnected As Boolean = False

    Public ReadOnly Property ActiveSync() As ActiveSync
        Get
            Return moActiveSync
        End Get
    End Property

    ''' <summary>
    ''' Fails when no terminal is there.
    ''' </summary>
    Public Sub Connect(ByVal waitForInit As Boolean, ByVal timeoutSeconds As Integer)
        If (Directory.Exists(DeviceRoot()) = False) Then
            Throw New IOException("No device is connected.")
        End If
        mbConnected = True
    End Sub

    Public Sub Disconnect()
        mbConnected = False
    End Sub

    Public Function EnumFiles(ByVal fileName As String) As FileList
        Dim sPath As String = DevicePath(fileName)
        Dim oList As New FileList
        Dim sFiles As String() = Directory.GetFiles(Path.GetDirectoryName(sPath), Path.GetFileName(sPath))
        Array.Sort(sFiles)
        For Each sFile As String In sFiles
            oList.Add(New FileInformation(Path.GetFileName(sFile)))
        Next
        Return oList
    End Function

    Public Sub CopyFileFromDevice(ByVal localFileName As String, ByVal remoteFileName As String)
        File.Copy(DevicePath(remoteFileName), localFileName)
    End Sub

    Public Sub CopyFileToDevice(ByVal localFileName As String, ByVal remoteFileName As String, ByVal overwrite As Boolean)
        File.Copy(localFileName, DevicePath(remoteFileName), overwrite)
    End Sub

    Public Sub DeleteDeviceFile(ByVal fileName As String)
        File.Delete(DevicePath(fileName))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mbConnected = False
        moActiveSync.StopWatching()
    End Sub

    Friend Shared Function DeviceRoot() As String
        Return Environment.GetEnvironmentVariable("RAPI_DEVICE_DIR")
    End Function

    Private Function DevicePath(ByVal i_sDeviceFile As String) As String
        If (mbConnected = False) Then
            Throw New IOException("Not connected to the device.")
        End If
        Return Path.Combine(DeviceRoot(), i_sDeviceFile.Replace("\"c, Path.DirectorySeparatorChar).TrimStart(Path.DirectorySeparatorChar))
    End Function

End Class
