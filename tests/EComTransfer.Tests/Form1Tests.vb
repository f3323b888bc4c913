Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ECom_Transfer
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as the program does: shown (Load), its tray icon and buttons clicked, and the
''' terminal standing as the folder that RAPI_DEVICE_DIR names (see stubs/).
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named with a new GUID, so tests
    ''' share no files; Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly msRoot As String = Path.Combine(Path.GetTempPath(), "ecom-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Nothing creates this folder up front: the ActiveSync watcher polls it every 500 ms, and its
    ''' appearing counts as docking.
    ''' </summary>
    Private ReadOnly msDevice As String = Path.Combine(msRoot, "device")
    Private ReadOnly msStorage As String = Path.Combine(msRoot, "storage")
    Private ReadOnly msWorking As String = Path.Combine(msRoot, "working")
    ''' <summary>
    ''' The default settings object is shared by every test, so New sets each value the tests rely
    ''' on and Dispose puts OverwriteSummary back; parallel tests are turned off so they don't race
    ''' on it.
    ''' </summary>
    Private ReadOnly moSettings As ECom_Transfer.My.MySettings = ECom_Transfer.My.MySettings.Default
    ''' <summary>
    ''' As a field initializer, the form is constructed before New sets the environment variable and
    ''' settings; it is only shown, which runs Load, at the end of New.
    ''' </summary>
    Private ReadOnly moForm As New Form1
    ''' <summary>
    ''' Counts BalloonTipShown events, each taken as one finished pass: the first dock waits for 1,
    ''' a second pass for 2.
    ''' </summary>
    Private miSyncsComplete As Integer = 0
    Private mbBalloonClosed As Boolean = False
    Private Shared ReadOnly NL As String = Environment.NewLine

    Public Sub New()
        ' Only the working folder is made here; storage is left absent so the tray-click test can
        ' check that the form creates it.
        Directory.CreateDirectory(msWorking)
        ' RAPI.DeviceRoot reads this variable on every call, so the watcher and every device path
        ' follow this test's folder.
        Environment.SetEnvironmentVariable("RAPI_DEVICE_DIR", msDevice)
        moSettings.StorageDirectory = msStorage
        moSettings.TerminalFileLocation = ""
        moSettings("WorkingDirectory") = msWorking
        ' The handlers are attached before Show so no balloon is missed.
        AddHandler moForm.NotifyIcon1.BalloonTipShown, Sub() miSyncsComplete += 1
        AddHandler moForm.NotifyIcon1.BalloonTipClosed, Sub() mbBalloonClosed = True
        moForm.Show()
    End Sub

    ''' <summary>
    ''' HiddenButtonRunsThePass... turns OverwriteSummary off, so it is set back to True for later
    ''' tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        moSettings("OverwriteSummary") = True
        ' The Exit tests have already disposed the form, so it is only closed if it is still
        ' alive.
        If (moForm.IsDisposed = False) Then
            moForm.Close()
            moForm.Dispose()
        End If
        Directory.Delete(msRoot, True)
    End Sub

    ''' <summary>
    ''' Polls every 20 ms for up to 20 s, pumping messages with DoEvents so that form events and
    ''' BeginInvoke posts run on this thread, which showed the form. It returns False on timeout, so
    ''' a caller's Assert.True fails instead of hanging.
    ''' </summary>
    Private Shared Function WaitFor(ByVal i_oCondition As Func(Of Boolean)) As Boolean
        Dim oEnd As Date = Now.AddSeconds(20)
        While (i_oCondition() = False)
            If (Now > oEnd) Then
                Return False
            End If
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' OnMouseClick is not public, so it is invoked through reflection with one left click, raising
    ''' MouseClick as a user's click would.
    ''' </summary>
    Private Sub ClickTrayIcon()
        GetType(NotifyIcon).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(moForm.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ''' <summary>
    ''' Docks the terminal: its "\My Documents\" folder appears at once, holding these files.
    ''' </summary>
    Private Sub Dock(ByVal ParamArray i_sFiles As String())
        ' The files are written to a sibling folder and moved in one step, so the watcher never
        ' sees the device half filled; MakePipes uses the same folder, so its pipes move along.
        Dim sStaging As String = msDevice & "-staging"
        Directory.CreateDirectory(Path.Combine(sStaging, "My Documents"))
        For Each sFile As String In i_sFiles
            ' The content names the file, so a copied file ("Scans.csv from terminal") can be told
            ' apart from a stored one.
            File.WriteAllText(Path.Combine(sStaging, "My Documents", sFile), sFile & " from terminal" & NL)
        Next
        Directory.Move(sStaging, msDevice)
    End Sub

    Private Function Terminal(ByVal i_sFile As String) As String
        Return Path.Combine(msDevice, "My Documents", i_sFile)
    End Function

    Private Function Stored(ByVal i_sFile As String) As String
        Return Path.Combine(msStorage, i_sFile)
    End Function

    ''' <summary>
    ''' Asserts the count reaches 1, so it only fits a test's first dock.
    ''' </summary>
    Private Sub DockAndSync(ByVal ParamArray i_sFiles As String())
        Dock(i_sFiles)
        Assert.True(WaitFor(Function() miSyncsComplete = 1), "no Sync Complete")
    End Sub

    <Fact>
    Public Sub StartHidesTheWindowAndShowsTheTrayIcon()
        ' Waits because the window may hide itself after Load has returned.
        Assert.True(WaitFor(Function() moForm.Visible = False))
        Assert.True(moForm.NotifyIcon1.Visible)
        Assert.NotNull(moForm.NotifyIcon1.Icon)
        Assert.Equal(moForm.Text, moForm.NotifyIcon1.Text)
        Assert.Equal("Jalnenia ECOM Transfer v" & Application.ProductVersion, moForm.Text)
    End Sub

    <Fact>
    Public Sub TrayClickShowsBothFoldersEndingInBackslash()
        ' Shown with a trailing backslash added: "\Data" becomes "\Data\".
        moSettings.TerminalFileLocation = "\Data"
        ClickTrayIcon()
        Assert.True(moForm.Visible)
        Assert.Equal("\Data\", moForm.txtTerminalLocation.Text)
        Assert.Equal(msStorage & "\", moForm.txtSaveLoc.Text)
        Assert.True(Directory.Exists(msStorage))

        ' With both settings empty, the defaults are "\My Documents\" and "EComTransfer" under the
        ' user's documents; TrimEnd avoids a doubled backslash.
        moSettings.TerminalFileLocation = ""
        moSettings.StorageDirectory = ""
        ClickTrayIcon()
        Assert.Equal("\My Documents\", moForm.txtTerminalLocation.Text)
        Dim sDefault As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).TrimEnd("\"c) & "\EComTransfer\"
        Assert.Equal(sDefault, moForm.txtSaveLoc.Text)
        Assert.True(Directory.Exists(sDefault))
    End Sub

    <Fact>
    Public Sub UpdateHideSavesBothFoldersForTheNextStart()
        ClickTrayIcon()
        moForm.txtTerminalLocation.Text = "\Scans\"
        moForm.txtSaveLoc.Text = msRoot & "\picked\"
        moForm.cmdUpdateHide.PerformClick()
        Assert.False(moForm.Visible)

        ' Reload re-reads the saved values, so this shows cmdUpdateHide saved them and did not
        ' just keep them in memory.
        moSettings.Reload()
        Assert.Equal("\Scans\", moSettings.TerminalFileLocation)
        ClickTrayIcon()
        Assert.Equal("\Scans\", moForm.txtTerminalLocation.Text)
        Assert.Equal(msRoot & "\picked\", moForm.txtSaveLoc.Text)
    End Sub

    <Fact>
    Public Sub CancelHidesWithoutSaving()
        ClickTrayIcon()
        moForm.txtTerminalLocation.Text = "\Scans\"
        moForm.cmdCancel.PerformClick()
        Assert.False(moForm.Visible)
        ClickTrayIcon()
        ' The setting stayed empty, so the default shows again.
        Assert.Equal("\My Documents\", moForm.txtTerminalLocation.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowAndLetsGoOfTheTerminal()
        ClickTrayIcon()
        moForm.cmdExit.PerformClick()
        Assert.True(moForm.IsDisposed)

        Dock("Scans.csv")
        ' Two seconds span four 500 ms polls, so a watcher still running would have copied the
        ' file by now.
        Threading.Thread.Sleep(2000)
        Assert.True(File.Exists(Terminal("Scans.csv")))
        Assert.False(File.Exists(Stored("Scans.csv")))
    End Sub

    <Fact>
    Public Sub ExitDuringAPassLetsThePassEndFirst()
        ' A.csv is a named pipe, so copying it blocks; Dock() then moves the staging folder, pipe
        ' included, into place.
        MakePipes("A.csv")
        Dock()
        ' One working subfolder means the pass has begun and is stuck on A.csv.
        Assert.True(WaitFor(Function() Directory.GetDirectories(msWorking).Length = 1))
        ClickTrayIcon()
        ' The release runs on another task after 1 s while PerformClick holds this thread; the
        ' asserts expect Exit to wait until the pass has stored A.csv and deleted it from the
        ' terminal.
        Task.Run(Sub()
                     Threading.Thread.Sleep(1000)
                     Release(Terminal("A.csv"))
                 End Sub)
        moForm.cmdExit.PerformClick()
        Assert.True(moForm.IsDisposed)
        Assert.True(File.Exists(Stored("A.csv")))
        Assert.False(File.Exists(Terminal("A.csv")))
    End Sub

    <Fact>
    Public Sub DockingCopiesTheFilesAndSendsTheList()
        Directory.CreateDirectory(msStorage)
        File.WriteAllText(Stored("InventoryItems.csv"), "list")
        DockAndSync("Scans.csv", "Counts.csv")

        Assert.Equal("Scans.csv from terminal" & NL, File.ReadAllText(Stored("Scans.csv")))
        Assert.True(File.Exists(Stored("Counts.csv")))
        Assert.False(File.Exists(Terminal("Scans.csv")))
        Assert.False(File.Exists(Terminal("Counts.csv")))
        ' A stored InventoryItems.csv is expected to be sent to the terminal.
        Assert.Equal("list", File.ReadAllText(Terminal("InventoryItems.csv")))
        Assert.Empty(Directory.GetDirectories(msWorking))
        Assert.True(WaitFor(Function() mbBalloonClosed), "the Sync Complete balloon stays")
    End Sub

    <Fact>
    Public Sub EmptyTerminalFolderStillEndsInSyncCompleteAndSendsNothingWithoutAList()
        ' With no list in storage, nothing is expected to be sent to the terminal.
        DockAndSync()
        Assert.Empty(Directory.GetFiles(Path.Combine(msDevice, "My Documents")))
        Assert.Empty(Directory.GetDirectories(msWorking))
    End Sub

    <Fact>
    Public Sub AMergeThatFailsStillEndsThePassAndTheNextDockSyncs()
        ' The working folder is missing while no file was copied to create it.
        moSettings("WorkingDirectory") = Path.Combine(msRoot, "missing")
        DockAndSync()
        Dim sGone As String = Path.Combine(msRoot, "gone")
        ' Waiting lets the watcher see the folder gone, so moving it back counts as a new dock and
        ' starts a second pass.
        MoveAndWait(msDevice, sGone)
        File.WriteAllText(Path.Combine(sGone, "My Documents", "Scans.csv"), "scan")
        Directory.Move(sGone, msDevice)
        Assert.True(WaitFor(Function() miSyncsComplete = 2), "the next dock did not sync")
        Assert.Equal("scan", File.ReadAllText(Stored("Scans.csv")))
    End Sub

    <Fact>
    Public Sub MergeFollowsTheRulesForEachName()
        Directory.CreateDirectory(msStorage)
        ' The asserts below expect: Scans.csv copied, ScannedSummary and ScannedProducts replaced,
        ' Counts appended, InventoryItemsUpdate taken from an older working folder that is then
        ' removed, and InventoryItems left unmerged.
        For Each sName As String In {"ScannedSummary", "ScannedProducts", "InventoryItems", "InventoryItemsUpdate", "Counts"}
            File.WriteAllText(Stored(sName & ".csv"), "stored" & NL)
        Next
        Dim sOlder As String = Path.Combine(msWorking, "20000101000000-older")
        Directory.CreateDirectory(sOlder)
        File.WriteAllText(Path.Combine(sOlder, "InventoryItemsUpdate.csv"), "update" & NL)

        DockAndSync("ScannedSummary.csv", "ScannedProducts.csv", "InventoryItems.csv", "Counts.csv", "Scans.csv")

        Assert.Equal("Scans.csv from terminal" & NL, File.ReadAllText(Stored("Scans.csv")))
        Assert.Equal("ScannedSummary.csv from terminal" & NL, File.ReadAllText(Stored("ScannedSummary.csv")))
        Assert.Equal("ScannedProducts.csv from terminal" & NL, File.ReadAllText(Stored("ScannedProducts.csv")))
        Assert.Equal("stored" & NL & "Counts.csv from terminal" & NL, File.ReadAllText(Stored("Counts.csv")))
        Assert.Equal("update" & NL, File.ReadAllText(Stored("InventoryItemsUpdate.csv")))
        Assert.False(Directory.Exists(sOlder))
        ' InventoryItems.csv stays in this pass's working folder, which is kept for it.
        Assert.Equal("stored" & NL, File.ReadAllText(Stored("InventoryItems.csv")))
        Dim sKept As String() = Directory.GetDirectories(msWorking)
        Assert.Single(sKept)
        Assert.Equal({"InventoryItems.csv"}, Directory.GetFiles(sKept(0)).Select(Function(s) Path.GetFileName(s)))
    End Sub

    <Fact>
    Public Sub HiddenButtonRunsThePassAndAppendsScannedSummaryWithOverwriteOff()
        moSettings("OverwriteSummary") = False
        DockAndSync("ScannedSummary.csv")
        File.WriteAllText(Terminal("ScannedSummary.csv"), "second scan" & NL)

        ' PerformClick does nothing for a button that can't be selected, such as a hidden one, so
        ' the protected OnClick is invoked through reflection.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(moForm.Button1, {EventArgs.Empty})

        Assert.True(WaitFor(Function() miSyncsComplete = 2))
        ' With OverwriteSummary off, the second copy is appended to the first.
        Assert.Equal("ScannedSummary.csv from terminal" & NL & "second scan" & NL, File.ReadAllText(Stored("ScannedSummary.csv")))
        Assert.False(File.Exists(Terminal("ScannedSummary.csv")))
    End Sub

    ''' <summary>
    ''' Moves the terminal's folder, and waits for the next look of ActiveSync at it.
    ''' </summary>
    Private Shared Sub MoveAndWait(ByVal i_sFrom As String, ByVal i_sTo As String)
        Directory.Move(i_sFrom, i_sTo)
        ' 1.5 s spans three 500 ms polls, so the watcher has seen the change before the caller
        ' goes on.
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>
    ''' Puts pipes on the terminal to be docked: copying one waits until the test opens its other end.
    ''' </summary>
    Private Sub MakePipes(ByVal ParamArray i_sPipes As String())
        Dim sStaging As String = Path.Combine(msDevice & "-staging", "My Documents")
        Directory.CreateDirectory(sStaging)
        For Each sPipe As String In i_sPipes
            ' The path is quoted in case it holds spaces; WaitForExit makes sure the pipe exists
            ' before anything uses it.
            Process.Start("mkfifo", """" & Path.Combine(sStaging, sPipe) & """").WaitForExit()
        Next
    End Sub

    ''' <summary>
    ''' Opens the other end of a pipe on the terminal, so that the copy waiting on it goes on.
    ''' </summary>
    Private Shared Sub Release(ByVal i_sPipe As String)
        ' Opening a pipe for writing blocks until its reader opens it, so this runs on a task with
        ' a 20 s limit; closing at once ends the data, so the copied file is empty.
        Assert.True(Task.Run(Sub() File.Open(i_sPipe, FileMode.Open, FileAccess.Write, FileShare.ReadWrite).Close()).Wait(20000))
    End Sub

    <Fact>
    Public Sub UndockingStopsAfterTheCurrentFileAndLeavesTheRestForTheNextPass()
        Directory.CreateDirectory(msStorage)
        File.WriteAllText(Stored("InventoryItems.csv"), "list")
        ' EnumFiles sorts the names, so the pass copies A.csv first, then B.csv, then C.csv.
        MakePipes("A.csv", "B.csv")
        Dock("C.csv")
        Dim sGone As String = Path.Combine(msRoot, "gone")

        ' Undocked and docked again while A.csv is copied: the pass ends after A.csv.
        Assert.True(WaitFor(Function() Directory.GetDirectories(msWorking).Length = 1))
        ' The pause lets the copy reach A.csv and block on it before the undock.
        Threading.Thread.Sleep(1000)
        MoveAndWait(msDevice, sGone)
        ' Docked again at once; the pass is still expected to stop after A.csv, leaving C.csv on
        ' the terminal.
        Directory.Move(sGone, msDevice)
        Release(Terminal("A.csv"))
        Assert.True(WaitFor(Function() miSyncsComplete = 1), "the pass went on after A.csv")
        Assert.True(File.Exists(Stored("A.csv")))
        Assert.True(File.Exists(Terminal("C.csv")))

        ' The next pass takes B.csv; undocked for good while it does, it ends, and C.csv stays.
        Assert.True(WaitFor(Function() Directory.GetDirectories(msWorking).Length = 1))
        Threading.Thread.Sleep(1000)
        MoveAndWait(msDevice, sGone)
        ' The pipe moved with the folder, so it is opened at its new place to let the copy of
        ' B.csv finish.
        Release(Path.Combine(sGone, "My Documents", "B.csv"))
        Assert.True(WaitFor(Function() miSyncsComplete = 2), "no Sync Complete")
        Assert.True(File.Exists(Stored("B.csv")))
        Assert.True(File.Exists(Path.Combine(sGone, "My Documents", "C.csv")))
        Assert.False(File.Exists(Stored("C.csv")))
    End Sub

    <Fact>
    Public Sub ProgressWindowShowsTheLatestStepAndCloses()
        ' Closes any window left by an earlier test, so Single below finds only the one opened
        ' here.
        ProgressClose()
        ProgressUpdateMax(2)
        ' 3 is above the maximum of 2, so the bar is expected to be held at 2.
        ProgressUpdateValue(3)
        ProgressUpdateText("Copying File A.csv")
        Dim oScreen As ProgressScreen = Application.OpenForms.OfType(Of ProgressScreen).Single
        Assert.True(oScreen.Visible)
        Assert.Equal("Copying File A.csv", oScreen.lblText.Text)
        Assert.Equal(2, oScreen.ProgressBar1.Value)

        ProgressClose()
        ' The field was cleared by the first close, so this second call is expected to do nothing.
        ProgressClose()
        Assert.True(oScreen.IsDisposed)
    End Sub

End Class
