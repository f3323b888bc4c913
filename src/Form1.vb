' Pulls CSV files off a connected handheld device into the PC's storage folder and then sends a
' replenishment list back to it, all from a form that lives in the tray. When the device connects,
' the ActiveSync Active event starts CopyFilesFromTerminal on a worker thread. That pass copies
' each device CSV into a fresh working subfolder and deletes it from the device. It then uploads
' InventoryItems.csv, disconnects, and runs ProcessTempDirs, which moves, replaces or appends each
' working file into storage. The flags mbIsConnected and mbIsCopyRunning are shared between the
' event handlers and the worker thread, so a pass can stop early and a new pass waits for the old
' one.
Imports OpenNETCF.Desktop.Communication
Imports System.IO

Public Class Form1

#Region " Private Class Attributes "

    ''' <summary>
    ''' Set by the Active and Listen events. The copy loop reads it after each file, so a device
    ''' that drops mid-pass stops further copies.
    ''' </summary>
    Dim mbIsConnected As Boolean = False
    ''' <summary>
    ''' True from just before a pass starts until its end, including when the connect fails. A new
    ''' Active event polls it before starting another pass.
    ''' </summary>
    Dim mbIsCopyRunning As Boolean = False

    ''' <summary>
    ''' Last worker thread started by Active. Closing the form joins it.
    ''' </summary>
    Dim moCopyFiles As Threading.Thread = Nothing

#End Region


#Region "Active Sync Stuff"

    ''' <summary>
    ''' WithEvents wires the Active and Listen handlers once Load assigns the instance taken from
    ''' moRAPI.
    ''' </summary>
    WithEvents moActiveSync As ActiveSync
    Private WithEvents moRAPI As RAPI

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A running pass ends before the connection it uses is let go.
        If (moCopyFiles IsNot Nothing) Then
            moCopyFiles.Join()
        End If
        moActiveSync = Nothing
        If (moRAPI IsNot Nothing) Then
            Try
                moRAPI.Disconnect()
            Catch ex As Exception
            End Try
            moRAPI.Dispose()
            moRAPI = Nothing
        End If
        ProgressScreenMethods.ProgressClose()
        ' Mono's NotifyIcon does not join the form's components, so the form's Dispose misses it.
        NotifyIcon1.Dispose()
    End Sub


    ''' <summary>
    ''' Hide inside Load doesn't stop the form from being shown when Load returns. Timer1's first
    ''' tick hides it again, leaving only the tray icon.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Hide()
        Me.Text = Me.Text & " v" & Application.ProductVersion
        Timer1.Enabled = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.Icon = My.Resources.Disconnected
        NotifyIcon1.Visible = True
        moRAPI = New RAPI()
        moActiveSync = moRAPI.ActiveSync
    End Sub

#Region " Sync Stufff "


    ''' <summary>
    ''' Runs for each device connection. It polls every 250 ms until any earlier pass clears
    ''' mbIsCopyRunning. Only then does it set both flags and start a new pass on its own thread.
    ''' </summary>
    Private Sub moActiveSync_Active() Handles moActiveSync.Active

        While (mbIsCopyRunning = True)
            System.Threading.Thread.Sleep(250)
        End While

        mbIsConnected = True
        mbIsCopyRunning = True

        moCopyFiles = New System.Threading.Thread(AddressOf CopyFilesFromTerminal)
        moCopyFiles.Start()

    End Sub

    ''' <summary>
    ''' Only clears the flag. The running pass notices at its next file boundary, and later steps
    ''' that need the device fail quietly.
    ''' </summary>
    Private Sub moActiveSync_Listen() Handles moActiveSync.Listen
        mbIsConnected = False
    End Sub
#End Region

    Private Sub CopyFilesFromTerminal()

        mbIsCopyRunning = True

        Dim oFileList As FileList
        Dim i As Integer

        Dim sLocalPath As String
        ' Each pass gets its own subfolder of the working folder: a yyyyMMddHHmmss timestamp, a
        ' hyphen, a new GUID and a trailing backslash. Two passes never share a folder, even
        ' within the same second.
        sLocalPath = GetFolderWorking() & Now.ToString("yyyyMMddHHmmss") & "-" & Guid.NewGuid.ToString & "\"

        ' Mono's NotifyIcon draws through windows of the calling thread, so the UI thread updates it.
        Me.BeginInvoke(New MethodInvoker(Sub() NotifyIcon1.Icon = My.Resources.Connected))

        Try
            moRAPI.Connect(False, 2)
        Catch ex As Exception
            ' A failed connect only clears the flag and resets the icon. Nothing is copied,
            ' uploaded or merged.
            mbIsCopyRunning = False
            Me.BeginInvoke(New MethodInvoker(Sub() NotifyIcon1.Icon = My.Resources.Disconnected))
            Exit Sub
        End Try

        oFileList = Nothing

        Dim sTerminalLoc As String
        sTerminalLoc = GetTerminalLocation()

        Try
            ' A failed listing is treated the same as no files, so the upload and merge below
            ' still run.
            oFileList = moRAPI.EnumFiles(sTerminalLoc & "*.csv")
        Catch ex As Exception
            oFileList = Nothing
        End Try

        If (oFileList IsNot Nothing) Then
            ' The maximum is one more than the file count. For 3 files it is 4, and the values
            ' reported are 1, 2 and 3.
            ProgressUpdateMax(oFileList.Count + 1)
            For i = 0 To (oFileList.Count - 1)
                ProgressUpdateValue(i + 1)
                CopyFileToPC(sTerminalLoc, oFileList.Item(i), sLocalPath)
                If (mbIsConnected = False) Then
                    Exit For
                End If
            Next
        End If


        ' The upload comes after the device's CSV files are copied and deleted. Sending it first
        ' would pull the fresh list straight back and delete it from the device.
        ' A device gone during the pass makes the upload fail; the pass still ends.
        Try
            UploadReplenishmentFile(moRAPI, sTerminalLoc)
        Catch ex As Exception
        End Try

        Try
            moRAPI.Disconnect()
        Catch ex As Exception
        End Try

        ' Every working subfolder is processed, not only this pass's, so folders left by an
        ' interrupted or failed pass are merged now. A failed merge leaves its files for a later
        ' pass, and this pass still ends.
        Try
            ProcessTempDirs()
        Catch ex As Exception
        End Try

        ProgressClose()

        mbIsCopyRunning = False

        Me.BeginInvoke(New MethodInvoker(Sub()
                                             NotifyIcon1.Icon = My.Resources.Disconnected
                                             NotifyIcon1.ShowBalloonTip(5000, Me.Text, "Sync Complete", ToolTipIcon.Info)
                                         End Sub))

    End Sub

    ''' <summary>
    ''' Copies one device file into the pass folder and deletes it from the device only after the
    ''' copy succeeds. A failed copy exits before the delete, so the file stays on the device for a
    ''' later pass. The folder is created at the first file, so a pass with no files leaves no empty
    ''' folder.
    ''' </summary>
    Private Sub CopyFileToPC(ByVal i_sSourceDir As String, ByVal i_oFile As FileInformation, ByVal i_sFolderTo As String)

        Dim sFile As String
        sFile = Path.GetFileName(i_oFile.FileName)

        ProgressUpdateText("Copying File " & sFile)

        If (Directory.Exists(i_sFolderTo) = False) Then
            Try
                Directory.CreateDirectory(i_sFolderTo)
            Catch ex As Exception
                ProgressUpdateText("Error creating " & i_sFolderTo & " " & ex.Message)
                Exit Sub
            End Try
        End If

        Try
            moRAPI.CopyFileFromDevice(i_sFolderTo & sFile, i_sSourceDir & sFile)
        Catch ex As Exception
            ProgressUpdateText("Error copying " & i_sFolderTo & " " & ex.Message)
            Exit Sub
        End Try

        Try
            moRAPI.DeleteDeviceFile(i_sSourceDir & sFile)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Uploads nothing when storage holds no InventoryItems.csv. Otherwise it overwrites the device
    ''' copy in the terminal folder. Exceptions go to the caller, which ignores them.
    ''' </summary>
    Private Sub UploadReplenishmentFile(ByVal i_oRAPI As RAPI, ByVal i_sTerminalDir As String)

        Dim sStorage As String = GetFolderStorage()

        If (System.IO.File.Exists(sStorage & "InventoryItems.csv") = False) Then
            Exit Sub
        End If

        i_oRAPI.CopyFileToDevice(sStorage & "InventoryItems.csv", i_sTerminalDir & "InventoryItems.csv", True)


    End Sub

    ''' <summary>
    ''' Every subfolder of the working folder is merged into the same storage folder, one after
    ''' another.
    ''' </summary>
    Private Sub ProcessTempDirs()

        Dim oDirs As String()
        Dim sDir As String
        Dim sStorage As String

        oDirs = Directory.GetDirectories(GetFolderWorking)
        sStorage = GetFolderStorage()

        For Each sDir In oDirs
            ProcessTempDir(sDir, sStorage)
        Next

        ProgressClose()

    End Sub

    ''' <summary>
    ''' The folder is listed again after processing. It is deleted only when nothing is left, so
    ''' files that were not moved keep it for a later pass.
    ''' </summary>
    Private Sub ProcessTempDir(ByVal i_sDir As String, ByVal i_sStoragePath As String)

        Dim oFiles As String()
        Dim sFile As String
        Dim i As Integer

        oFiles = Directory.GetFiles(i_sDir)
        i = 1

        ProgressUpdateMax(oFiles.Length)

        For Each sFile In oFiles
            ProgressUpdateValue(i + 1)
            ProcessTempFile(sFile, i_sStoragePath)
            i = i + 1
        Next

        oFiles = Directory.GetFiles(i_sDir)
        If (oFiles.Length <= 0) Then
            Directory.Delete(i_sDir)
        End If
    End Sub

    ''' <summary>
    ''' A name not yet in storage is simply moved there. Otherwise the lower-cased base name picks
    ''' the rule, so ScannedSummary.CSV matches "scannedsummary".
    ''' </summary>
    Private Sub ProcessTempFile(ByVal i_sFile As String, ByVal i_sStoragePath As String)

        Dim sName As String
        Dim sTarget As String

        sName = Path.GetFileName(i_sFile)
        sTarget = i_sStoragePath & sName

        If (System.IO.File.Exists(sTarget) = False) Then
            ProgressUpdateText("Copying file " & sName)
            System.IO.File.Move(i_sFile, sTarget)
            Exit Sub
        End If

        Dim sBaseName As String
        sBaseName = Path.GetFileNameWithoutExtension(i_sFile).ToLower

        ' With OverwriteSummary off, this branch and the next two don't match, so the summary
        ' falls through to the append below.
        If (sBaseName = "scannedsummary") And My.Settings.OverwriteSummary = True Then
            Try
                System.IO.File.Delete(sTarget)
                System.IO.File.Move(i_sFile, sTarget)
            Catch ex As Exception
            End Try
        ElseIf (sBaseName = "scannedproducts") And My.Settings.OverwriteScannedProducts = True Then
            Try
                System.IO.File.Delete(sTarget)
                System.IO.File.Move(i_sFile, sTarget)
            Catch ex As Exception
            End Try
        ElseIf (sBaseName = "inventoryitems") Then
            Try
            Catch ex As Exception
            End Try
        ElseIf (sBaseName = "inventoryitemsupdate") Then
            Try
                System.IO.File.Delete(sTarget)
                System.IO.File.Move(i_sFile, sTarget)
            Catch ex As Exception
            End Try
        Else

            ' Appends every line of the working file to the stored file, then deletes the working
            ' copy. If any step throws, the working file is kept and both streams are disposed.
            ProgressUpdateText("Merging file " & sName)
            Dim oReader As TextReader = Nothing
            Dim oWriter As StreamWriter = Nothing
            Try
                Dim line As String = ""

                oReader = File.OpenText(i_sFile)
                oWriter = File.AppendText(sTarget)

                line = oReader.ReadLine

                While Not (line Is Nothing)
                    oWriter.WriteLine(line)
                    line = oReader.ReadLine
                End While

                oReader.Close()
                oReader.Dispose()
                oWriter.Close()
                oWriter.Dispose()

                System.IO.File.Delete(i_sFile)
            Catch ex As Exception
                If (oReader IsNot Nothing) Then oReader.Dispose()
                If (oWriter IsNot Nothing) Then oWriter.Dispose()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Falls back to \My Documents\ when the setting is empty and always ends with a backslash. For
    ''' example, "\Storage Card" becomes "\Storage Card\".
    ''' </summary>
    Private Function GetTerminalLocation() As String

        Dim sPath As String

        sPath = My.Settings.TerminalFileLocation

        If String.IsNullOrEmpty(sPath) Then
            sPath = "\My Documents\"
        End If

        If (sPath.EndsWith("\") = False) Then
            sPath = sPath & "\"
        End If

        GetTerminalLocation = sPath
    End Function


    ''' <summary>
    ''' Falls back to the user's application data path. Callers append subfolder and file names
    ''' directly, so the trailing backslash is required.
    ''' </summary>
    Private Function GetFolderWorking() As String

        Dim sPath As String

        sPath = My.Settings.WorkingDirectory

        If String.IsNullOrEmpty(sPath) Then
            sPath = Application.UserAppDataPath
        End If

        If (sPath.EndsWith("\") = False) Then
            sPath = sPath & "\"
        End If

        GetFolderWorking = sPath


    End Function

    ''' <summary>
    ''' Falls back to the user's Documents folder plus "EComTransfer\". Each call makes sure the
    ''' folder exists, including the call from ShowForm.
    ''' </summary>
    Private Function GetFolderStorage() As String

        Dim sPath As String

        sPath = My.Settings.StorageDirectory


        If String.IsNullOrEmpty(sPath) Then
            sPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            If (sPath.EndsWith("\") = False) Then
                sPath = sPath & "\"
            End If
            sPath = sPath & "EComTransfer\"
        End If

        If (sPath.EndsWith("\") = False) Then
            sPath = sPath & "\"
        End If

        ' If the storage folder can't be created, the application exits. The copy thread calls
        ' this too, so the window is closed on its own thread.
        If (Directory.Exists(sPath) = False) Then
            Try
                Directory.CreateDirectory(sPath)
            Catch ex As Exception
                MsgBox("Error creating folder " & sPath & " " & ex.Message)
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     Me.Close()
                                                     Application.Exit()
                                                 End Sub))
                Stop
            End Try
        End If

        Return sPath

    End Function

#End Region

    ''' <summary>
    ''' Runs the same pass as a device connection, but directly on the clicking thread rather than
    ''' on moCopyFiles.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CopyFilesFromTerminal()
    End Sub

    ''' <summary>
    ''' Disabling the timer first makes this a one-time hide after startup.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Me.Hide()
    End Sub

    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        ShowForm()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ShowForm()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Fills the text boxes with the resolved paths, defaults included, rather than the raw
    ''' settings.
    ''' </summary>
    Private Sub ShowForm()
        txtSaveLoc.Text = GetFolderStorage()
        txtTerminalLocation.Text = GetTerminalLocation()
        Me.Show()
    End Sub

    ''' <summary>
    ''' The text is saved as typed. The getters later add a trailing backslash, and an empty box
    ''' falls back to the default path.
    ''' </summary>
    Private Sub cmdUpdateHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateHide.Click
        My.Settings.StorageDirectory = txtSaveLoc.Text
        My.Settings.TerminalFileLocation = txtTerminalLocation.Text
        My.Settings.Save()
        Me.Hide()
    End Sub

    Private Sub cmdBrowseSaveLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseSaveLoc.Click
        Dim oDlg As New FolderBrowserDialog
        oDlg.SelectedPath = txtSaveLoc.Text
        If (oDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            txtSaveLoc.Text = oDlg.SelectedPath
        End If
        oDlg.Dispose()
    End Sub
End Class
