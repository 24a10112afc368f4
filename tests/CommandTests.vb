''' <summary>Start, the Command menu, Check For Update and the Help menu.</summary>
Public Class CommandTests
    Inherits WindowTest

    <Fact>
    Public Sub StartShowsTheWindow()
        If Not Isolated() Then Return
        ' Open returns a list of texts. It is empty here, whereas it holds the running-game
        ' warning in the next test.
        Assert.Empty(Open())
        Assert.True(Main.Visible)
        Assert.Equal({"All components loaded successfully"}, Lines)
    End Sub

    <Fact>
    Public Sub StartWithTheGameRunningWarnsAndCloses()
        If Not Isolated() Then Return
        ' Running returns the started process, so Finally can kill it even when an assertion
        ' throws.
        Dim game = Running("TS3")
        Try
            Assert.Equal({"The Sims 3 is currently running, please close it and try again"}, Open())
            ' The warning also leaves the window hidden.
            Assert.False(Main.Visible)
        Finally
            game.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub FullDiagnosisShowsWhatItFinds()
        If Not Isolated() Then Return
        ' Touch returns each file's path, and the report is expected to show these paths verbatim.
        Dim disabled = Touch(Path.Combine(Install("The Sims 3"), "Mods", "Packages", "x.package.disabled"))
        Dim awesome = Touch(Path.Combine(Install("The Sims 3 World Adventures"), "Mods", "awesome.package"))
        Touch(Path.Combine(Documents, "DiscFailure.log"), "disc error 1", "disc error 2")
        Touch(Path.Combine(Documents, "DeviceConfig.log"), "=== Machine info ===", "CPU: 2 cores")
        Touch(Path.Combine(Documents, "Options.ini"), "[options]", "lotviewdistance = 2")
        Touch(Path.Combine(Install(Products(1)), "Game", "Bin", "skuversion.txt"), "gameversion = 2.0.86")
        ' The library sits under the first product's program path. It must be the only line after
        ' "Your configuration looks like this:" before the section's closing line.
        Dim library = Touch(Program(Products(0), "d3dx9_31.dll"))
        Open()
        Main.GenerateLogToolStripMenuItem.PerformClick()
        ' Each expected section list ends with a line of three spaces. Headings are matched
        ' exactly as the report spells them.
        Assert.Contains("gameversion = 2.0.86", Section("GAME VERSION"))
        ' Mono's MONO_IOMAP writes a new file into whichever of game/bin and Game/Bin it meets first, so the case of the path may differ.
        Assert.Equal({library, "   "}, Section("CUSTOM MOD FRAMWORK LIBRARY LOCATIONS").SkipWhile(Function(line) line <> "Your configuration looks like this:").Skip(1), StringComparer.OrdinalIgnoreCase)
        Assert.Equal({"DiskFailure log detected! Contents displayed below", "disc error 1", "disc error 2", "   "}, Section("CRITCIAL ERRORS"))
        Assert.Equal({"No known program conflicts detected", "   "}, Section("CONFLICTING SOFTWARE"))
        ' Only the disabled file is listed here. awesome.package appears under CORE MOD CONFIG
        ' instead.
        Assert.Equal({"The following files should be removed:", disabled, "   "}, Section("BROKEN/DISABLED PACKAGES"))
        Assert.Equal({"=== Machine info ===", "CPU: 2 cores", "   "}, Section("HARDWARE/SETTINGS SPECIFICATIONS"))
        Assert.Equal({"[options]", "lotviewdistance = 2", "   "}, Section("GAME EXTERNAL OPTIONS"))
        Assert.Contains(awesome, Section("CORE MOD CONFIG"))
        Assert.Contains("'The Sims 3 World Adventures\Mods' Folder Exists = True", Section("MOD FOLDER SETUP"))
    End Sub

    <Fact>
    Public Sub FullDiagnosisOn64BitShowsTheGameVersions()
        If Not Isolated() Then Return
        Touch(Path.Combine(Install(Products(1)), "Caches", "TCC_Version.txt"), "tcc = 1")
        Touch(Path.Combine(Install(Products(1)), "Game", "Bin", "skuversion.txt"), "gameversion = 2.0.86")
        Touch(Path.Combine(Install(Products(2)), "Game", "Bin", "skuversion.txt"), "gameversion = 3.0.1")
        OpenAs64Bit()
        Main.GenerateLogToolStripMenuItem.PerformClick()
        ' On 64-bit the section holds TCC_Version.txt first, then the second product's skuversion,
        ' then the third's, in that order.
        Assert.Equal({"tcc = 1", "gameversion = 2.0.86", "gameversion = 3.0.1", "   "}, Section("GAME VERSION"))
    End Sub

    <Fact>
    Public Sub FullDiagnosisOfACleanInstall()
        If Not Isolated() Then Return
        Open()
        Main.GenerateLogToolStripMenuItem.PerformClick()
        Assert.Equal({"No critical errors found", "   "}, Section("CRITCIAL ERRORS"))
        ' Even with nothing to remove, the heading line of this section is still written.
        Assert.Equal({"The following files should be removed:", "   "}, Section("BROKEN/DISABLED PACKAGES"))
        Assert.Equal({"   "}, Section("HARDWARE/SETTINGS SPECIFICATIONS"))
    End Sub

    ''' <summary>Desktop\TS3LOG.txt, with the Desktop made as Windows has it.</summary>
    Private Shared Function SavedLog() As String
        ' CreateDirectory does nothing if the folder already exists, so this can be called before
        ' or after Open.
        Dim desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Directory.CreateDirectory(desktop)
        Return Path.Combine(desktop, "TS3LOG.txt")
    End Function

    <Fact>
    Public Sub SaveLogWritesTheListToTheDesktop()
        If Not Isolated() Then Return
        Dim saved = SavedLog()
        Open()
        ' About fills the list first, so the saved file has several lines to compare.
        Main.AboutToolStripMenuItem.PerformClick()
        ' Answering runs the click and returns the texts shown during it; here that is one
        ' confirmation.
        Assert.Equal({"Your Logfile Has Been Saved To The Desktop"}, Answering(AddressOf Main.SaveLogToolStripMenuItem.PerformClick))
        Assert.Equal(Lines, IO.File.ReadAllLines(saved))
    End Sub

    <Fact>
    Public Sub ClearLogEmptiesTheList()
        If Not Isolated() Then Return
        Open()
        Main.ClearLogToolStripMenuItem.PerformClick()
        Assert.Empty(Lines)
    End Sub

    <Fact>
    Public Sub SaveLogAndClearLogTakeTheChecklistWhenItShows()
        If Not Isolated() Then Return
        Dim disabled = Touch(Path.Combine(ModsOf(Products(0)), "x.package.disabled"))
        Open()
        Main.KnownBadPackagesToolStripMenuItem.PerformClick()
        Dim saved = SavedLog()
        Answering(AddressOf Main.SaveLogToolStripMenuItem.PerformClick)
        ' While the checklist shows, Save writes its items rather than the list's lines.
        Assert.Equal({disabled}, IO.File.ReadAllLines(saved))
        Main.ClearLogToolStripMenuItem.PerformClick()
        Assert.Empty(Main.lbc.Items)
        ' Clear empties the checklist but leaves the list's startup line in place.
        Assert.Equal({"All components loaded successfully"}, Lines)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        If Not Isolated() Then Return
        Open()
        Main.ExitToolStripMenuItem.PerformClick()
        Assert.False(Main.Visible)
    End Sub

    ''' <summary>Clicks Check For Update while the stand-in site (UpdateUrl in this project's App.config) publishes the text, or answers nothing.</summary>
    Private Function CheckForUpdate(Optional published As String = Nothing) As String
        ' The listener is disposed only after the label has been read, so it is listening
        ' throughout the click.
        Using site As New Net.HttpListener()
            ' Without published text nothing listens, so the download fails and the label shows
            ' the failure message.
            If published IsNot Nothing Then
                ' The prefix must match UpdateUrl in the test project's App.config, or the request
                ' never reaches this listener.
                site.Prefixes.Add("http://127.0.0.1:8094/")
                site.Start()
                ' Exactly one request is answered: the published text is sent as ASCII and the
                ' response is closed. A second request would get no answer.
                site.BeginGetContext(Sub(result)
                                         Dim context = site.EndGetContext(result)
                                         Dim body = Text.Encoding.ASCII.GetBytes(published)
                                         context.Response.OutputStream.Write(body, 0, body.Length)
                                         context.Response.Close()
                                     End Sub, Nothing)
            End If
            Open()
            ' OnLinkClicked is a non-public instance method, so reflection calls it with the first
            ' link, raising LinkClicked the way a click does.
            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.lnkUpdate, {New LinkLabelLinkClickedEventArgs(Main.lnkUpdate.Links(0))})
            ' frmUpdate_Load has set the label by this point, and it is read through the My.Forms
            ' default instance.
            Return Sims_3_Repair_Utility.My.MyProject.Forms.frmUpdate.lblStatus.Text
        End Using
    End Function

    <Fact>
    Public Sub CheckForUpdateFindsANewerVersion()
        If Not Isolated() Then Return
        Assert.Equal("Version 1.0.0.1 is available, get it from the support forum (Help > Support Forum)", CheckForUpdate("1.0.0.1" & vbLf))
    End Sub

    <Fact>
    Public Sub CheckForUpdateFindsTheRunningVersion()
        If Not Isolated() Then Return
        ' An equal version takes the latest-version branch, since only a greater one counts as
        ' newer.
        Assert.Equal("You are running the latest version (1.0.0.0)", CheckForUpdate("1.0.0.0"))
    End Sub

    <Fact>
    Public Sub CheckForUpdateFailsWhenTheSiteDoesNotAnswer()
        If Not Isolated() Then Return
        ' With nothing listening, DownloadString throws. The exception is caught, so latest stays
        ' Nothing.
        Assert.Equal("The update check failed, please try again later", CheckForUpdate())
    End Sub

    <Fact>
    Public Sub AboutShowsWhatTheProgramIs()
        If Not Isolated() Then Return
        Open()
        Main.AboutToolStripMenuItem.PerformClick()
        ' About writes exactly five lines, and the description is the second.
        Assert.Equal(5, Lines.Count)
        Assert.StartsWith("Sims 3 Repair Utilities is a small program", Lines(1))
    End Sub

    <Fact>
    Public Sub SupportForumAndDocumentationSayWhenNoBrowserOpens()
        If Not Isolated() Then Return
        Open()
        ' The two items use different wordings, and each is matched exactly.
        Assert.Equal({"Sorry, we were unable to open your web browser"}, Answering(AddressOf Main.SupportForumToolStripMenuItem.PerformClick))
        Assert.Equal({"Sorry, we could not open your web browser"}, Answering(AddressOf Main.DocumentationToolStripMenuItem.PerformClick))
    End Sub
End Class
