''' <summary>The Tools menu.</summary>
Public Class ToolsTests
    Inherits WindowTest

    ''' <summary>Lays out the caches in the game's user folder, with its Thumbnails folder as the game makes it.</summary>
    Private Function Caches() As String()
        ' The WorldCaches entry is the folder, not the file, so its removal is what gets checked.
        ' The order of the entries is the order the cache cleaner's lines are expected in.
        Return {Touch(Path.Combine(Documents, "scriptCache.package")), Touch(Path.Combine(Documents, "simCompositorCache.package")),
                Touch(Path.Combine(Documents, "compositorCache.package")), Touch(Path.Combine(Documents, "CASPartCache.package")),
                Path.GetDirectoryName(Touch(Path.Combine(Documents, "WorldCaches", "world.nhd"))),
                Touch(Path.Combine(Documents, "Thumbnails", "CASThumbnails.package")), Touch(Path.Combine(Documents, "Thumbnails", "ObjectThumbnails.package"))}
    End Function

    Private Shared Sub AssertGone(paths As IEnumerable(Of String))
        ' Each path is passed as the failure message, so a failing check names the file or folder
        ' left behind.
        Assert.All(paths, Sub(gone) Assert.False(IO.File.Exists(gone) OrElse Directory.Exists(gone), gone))
    End Sub

    <Fact>
    Public Sub ClearCachesDeletesEachCache()
        If Not Isolated() Then Return
        Dim files = Caches()
        Open()
        Main.ClearCachesToolStripMenuItem.PerformClick()
        ' The deleted paths must appear exactly, and in Caches order, between the header and the
        ' trailing "...".
        Assert.Equal({"Initialize cache cleaner", "The following files have been deleted:"}.Concat(files).Concat({"...", "The operation completed successfully!"}), Lines)
        AssertGone(files)
    End Sub

    <Fact>
    Public Sub CleanPatchGameMovesTheModsAsideAndOpensTheLauncher()
        If Not Isolated() Then Return
        Dim files = Caches()
        Touch(Path.Combine(Documents, "Saves", "a.sims3"))
        For Each product In Products
            Touch(Path.Combine(ModsOf(product), product & ".package"))
        Next
        Open()
        Assert.Equal({"The process completed successfully!"}, Answering(AddressOf Main.CleanPatchGameToolStripMenuItem.PerformClick))
        Assert.Equal({"Initializing clean patch process...", "Initialize cache cleaner"}, Lines.Take(2))
        ' No line may begin with ERROR or FAILED.
        Assert.DoesNotContain(Lines, Function(line) line.StartsWith("ERROR") OrElse line.StartsWith("FAILED"))
        AssertGone(files)
        ' Each install's Mods goes to its own backup folder, paired by position with Products.
        For Each moved In {"Mods_S3", "Mods_WA", "Mods_HELS"}.Zip(Products, Function(folder, product) Path.Combine(Backup(folder), product & ".package"))
            Assert.True(IO.File.Exists(moved), moved)
        Next
        Assert.All(Products, Sub(product) Assert.False(Directory.Exists(ModsOf(product))))
        Assert.True(IO.File.Exists(Path.Combine(Backup("UserData"), "Saves", "a.sims3")))
        ' The launcher started is the third product's.
        Assert.Equal({Program(Products(2), "S3Launcher.exe")}, Started(1))
        Main.ClearCachesToolStripMenuItem.PerformClick()
        ' A later clean run starts from an emptied list, with the cleaner's header as its first
        ' line.
        Assert.Equal("Initialize cache cleaner", Lines(0))
    End Sub

    <Fact>
    Public Sub CleanPatchGameReplacesAnEarlierBackupAndKeepsTheOneNothingReplaces()
        If Not Isolated() Then Return
        Caches()
        ' The backup taken next holds "first", and the file is then rewritten to "second".
        Dim package = Touch(Path.Combine(ModsOf(Products(0)), "a.package"), "first")
        Open()
        Main.ModsToolStripMenuItem.PerformClick()
        Touch(package, "second")
        Answering(AddressOf Main.CleanPatchGameToolStripMenuItem.PerformClick)
        Assert.DoesNotContain(Lines, Function(line) line.StartsWith("ERROR"))
        ' The clean patch has replaced the earlier backup with the current mods.
        Assert.Equal({"second"}, IO.File.ReadAllLines(Path.Combine(Backup("Mods_S3"), "a.package")))
        Assert.All(Products, Sub(product) Assert.False(Directory.Exists(ModsOf(product))))
        ' Run again before the mods are restored: the backup is then their only copy.
        Answering(AddressOf Main.CleanPatchGameToolStripMenuItem.PerformClick)
        ' The second run finds no Mods folders, yet the backup still holds "second".
        Assert.Equal({"second"}, IO.File.ReadAllLines(Path.Combine(Backup("Mods_S3"), "a.package")))
    End Sub

    ''' <summary>World Adventures has no Mods folder; the base game's and High-End Loft Stuff's still go to their own backups.</summary>
    Private Sub CleanPatchGameMovesEachModsFolderToItsOwnBackup(sixtyFourBit As Boolean)
        ' This works only because this Mods folder is still empty.
        Directory.Delete(ModsOf(Products(1)))
        Dim base = Touch(Path.Combine(ModsOf(Products(0)), "base.package"))
        Dim hels = Touch(Path.Combine(ModsOf(Products(2)), "hels.package"))
        Caches()
        If sixtyFourBit Then OpenAs64Bit() Else Open()
        Answering(AddressOf Main.CleanPatchGameToolStripMenuItem.PerformClick)
        Assert.DoesNotContain(Lines, Function(line) line.StartsWith("ERROR"))
        Assert.True(IO.File.Exists(Path.Combine(Backup("Mods_S3"), "base.package")))
        Assert.True(IO.File.Exists(Path.Combine(Backup("Mods_HELS"), "hels.package")))
        ' The originals are gone, so the mods were moved rather than copied.
        Assert.False(IO.File.Exists(base) OrElse IO.File.Exists(hels))
    End Sub

    <Fact>
    Public Sub CleanPatchGameMovesEachModsFolderToItsOwnBackup()
        If Not Isolated() Then Return
        CleanPatchGameMovesEachModsFolderToItsOwnBackup(False)
    End Sub

    <Fact>
    Public Sub CleanPatchGameOn64BitMovesEachModsFolderToItsOwnBackup()
        If Not Isolated() Then Return
        CleanPatchGameMovesEachModsFolderToItsOwnBackup(True)
    End Sub

    Private Sub DeleteAwesomewareRemovesWhatItLists(sixtyFourBit As Boolean)
        ' Two files per product, six in all, which is why six lines are taken below.
        Dim files = Products.SelectMany(Function(product) {Touch(Path.Combine(ModsOf(product), "awesome.package")), Touch(Path.Combine(ModsOf(product), "aweconf.package"))}).ToList()
        If sixtyFourBit Then OpenAs64Bit() Else Open()
        Main.DeleteAwesomewareToolStripMenuItem.PerformClick()
        Assert.Equal("Found and removed the following files:", Lines(1))
        ' The found files follow the header line, and both sides are sorted because their order is
        ' not fixed.
        Assert.Equal(files.OrderBy(Function(file) file), Lines.Skip(2).Take(6).OrderBy(Function(file) file))
        AssertGone(files)
        Assert.Equal("Completed search for Awesomemod files. All listed files have been removed!", Lines.Last())
    End Sub

    <Fact>
    Public Sub DeleteAwesomewareRemovesWhatItLists()
        If Not Isolated() Then Return
        DeleteAwesomewareRemovesWhatItLists(False)
    End Sub

    <Fact>
    Public Sub DeleteAwesomewareOn64BitRemovesWhatItLists()
        If Not Isolated() Then Return
        DeleteAwesomewareRemovesWhatItLists(True)
    End Sub

    <Fact>
    Public Sub CreateNewUserdataSetsTheOldOneAsideAndOpensTheLauncher()
        If Not Isolated() Then Return
        Touch(Path.Combine(Documents, "Saves", "a.sims3"))
        Open()
        Main.CreateNewUserdataToolStripMenuItem.PerformClick()
        Assert.Equal("Success!", Lines(2))
        ' The user folder is renamed to the same path with " (OLD)" added, its saves inside.
        Assert.False(Directory.Exists(Documents))
        Assert.True(IO.File.Exists(Path.Combine(Documents & " (OLD)", "Saves", "a.sims3")))
        Assert.Equal({Program(Products(2), "S3Launcher.exe")}, Started(1))
    End Sub

    <Fact>
    Public Sub CreateNewUserdataOverAnEarlierOneKeepsBoth()
        If Not Isolated() Then Return
        Dim current = Touch(Path.Combine(Documents, "Saves", "b.sims3"))
        Dim earlier = Touch(Path.Combine(Documents & " (OLD)", "Saves", "a.sims3"))
        Open()
        Main.CreateNewUserdataToolStripMenuItem.PerformClick()
        ' An existing " (OLD)" folder blocks the rename, and both folders keep their files.
        Assert.Equal("ERROR: Could not rename UserData to 'The Sims 3 (OLD)'", Lines(2))
        Assert.True(IO.File.Exists(current) AndAlso IO.File.Exists(earlier))
    End Sub

    <Fact>
    Public Sub CreateNewUserdataWithoutUserdataFails()
        If Not Isolated() Then Return
        Open()
        Main.CreateNewUserdataToolStripMenuItem.PerformClick()
        ' The two lines after the first two.
        Assert.Equal({"Failed", "Could not locate UserData, this can occur on non-English installations"}, Lines.Skip(2))
    End Sub

    <Fact>
    Public Sub NormalModeEnablesTheModsAndStartsTheFirstGameFound()
        If Not Isolated() Then Return
        For Each product In Products
            Directory.Move(ModsOf(product), ModsOf(product) & "_Disabled")
        Next
        ' With the third product's TS3.exe gone, the second product's is started. In the safe-mode
        ' test below, where all are present, the third's is started.
        IO.File.Delete(Program(Products(2), "TS3.exe"))
        Open()
        Main.LaunchTS3ToolStripMenuItem.PerformClick()
        Assert.All(Products, Sub(product) Assert.True(Directory.Exists(ModsOf(product)) AndAlso Not Directory.Exists(ModsOf(product) & "_Disabled")))
        Assert.Equal({Program(Products(1), "TS3.exe")}, Started(1))
    End Sub

    <Fact>
    Public Sub SafeModeDisablesTheModsUntilNormalMode()
        If Not Isolated() Then Return
        Dim files = Caches()
        Open()
        Assert.Equal({"Your Mod folders have been renamed to ""Mods_Disabled,"" Run The Sims 3 Normally from the S3RU menu to re-enable your mods. The Sims 3 will now run in safe mode."},
                     Answering(AddressOf Main.SafeModeToolStripMenuItem.PerformClick))
        ' The startup line comes first, then the safe-mode line, then the cache cleaner.
        Assert.Equal({"All components loaded successfully", "Attempting to run TS3 in 'Safe Mode'", "Initialize cache cleaner"}, Lines.Take(3))
        AssertGone(files)
        Assert.All(Products, Sub(product) Assert.True(Directory.Exists(ModsOf(product) & "_Disabled") AndAlso Not Directory.Exists(ModsOf(product))))
        Assert.Equal({Program(Products(2), "TS3.exe")}, Started(1))
        Main.LaunchTS3ToolStripMenuItem.PerformClick()
        Assert.All(Products, Sub(product) Assert.True(Directory.Exists(ModsOf(product))))
        ' Normal Mode brings the Mods folders back and starts the game a second time.
        Assert.Equal(2, Started(2).Count)
    End Sub
End Class
