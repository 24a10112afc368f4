''' <summary>The Backup menu and its Restore menu.</summary>
Public Class BackupTests
    Inherits WindowTest

    ''' <summary>
    ''' The backup folders paired by position with Products: Mods_S3 with the first product, Mods_WA
    ''' with the second and Mods_HELS with the third. Zip stops at the shorter sequence, so a
    ''' shorter list checks fewer installs.
    ''' </summary>
    Private Shared ReadOnly Folders As String() = {"Mods_S3", "Mods_WA", "Mods_HELS"}

    ''' <summary>Puts a package named after the product into each install's Mods.</summary>
    Private Sub FillMods(version As String)
        ' Each install gets one file named after its own product, so after a backup the content
        ' can be traced to one install. The version text is what the asserts later read back.
        For Each product In Products
            Touch(Path.Combine(ModsOf(product), product & ".package"), version)
        Next
    End Sub

    ''' <summary>
    ''' Checks that each named backup folder holds its paired product's package with exactly one
    ''' line, the given version. Because the pairing is by position, {"ModsArchive",
    ''' "ModsArchiveWA"} checks only the first two products.
    ''' </summary>
    Private Sub BackedUp(folders As IEnumerable(Of String), version As String)
        For Each pair In folders.Zip(Products, Function(folder, product) Path.Combine(Backup(folder), product & ".package"))
            Assert.Equal({version}, IO.File.ReadAllLines(pair))
        Next
    End Sub

    <Fact>
    Public Sub ModsBackupCopiesEachModsFolderAndArchivesThePreviousOne()
        ' When Isolated() is false the test returns at once and checks nothing. Every test in
        ' these classes starts this way.
        If Not Isolated() Then Return
        FillMods("first")
        Open()
        Main.ModsToolStripMenuItem.PerformClick()
        ' Only these three lines in this order. There is no "Previous backup found" line because
        ' nothing had been backed up before.
        Assert.Equal({"Backing up Sims 3 Mods", "Creating backup container... done!", "The task has completed"}, Lines)
        BackedUp(Folders, "first")
        FillMods("second")
        Main.ModsToolStripMenuItem.PerformClick()
        ' The second click finds the first backups and archives them. The message must appear
        ' exactly twice, matching the two archive folders checked below.
        Assert.Equal(2, Lines.Where(Function(line) line = "Previous backup found, attempting to archive").Count())
        BackedUp(Folders, "second")
        ' The earlier "first" contents now sit in the archives, while the backup folders hold
        ' "second".
        BackedUp({"ModsArchive", "ModsArchiveWA"}, "first")
    End Sub

    <Fact>
    Public Sub ModsBackupSaysWhenAnInstallHasNoMods()
        If Not Isolated() Then Return
        ' Directory.Delete without recursion needs an empty folder, so this works only because
        ' nothing has been put in this Mods folder yet.
        Directory.Delete(ModsOf(Products(0)))
        Open()
        Main.ModsToolStripMenuItem.PerformClick()
        Assert.Contains("You don't have a Mods folder or it isn't in the default directory", Lines)
    End Sub

    <Fact>
    Public Sub UserdataBackupCopiesTheUserFolderAndArchivesThePreviousOne()
        If Not Isolated() Then Return
        ' Touch hands back the path it wrote. It is kept so the same save can be rewritten after
        ' the first backup.
        Dim save = Touch(Path.Combine(Documents, "Saves", "a.sims3"), "first")
        Open()
        Main.UserdataToolStripMenuItem.PerformClick()
        Assert.Equal({"first"}, IO.File.ReadAllLines(Path.Combine(Backup("UserData"), "Saves", "a.sims3")))
        Touch(save, "second")
        Main.UserdataToolStripMenuItem.PerformClick()
        Assert.Contains("Previous backup found, attempting to archive", Lines)
        ' After the second backup, UserData holds the new content and UserDataArchive holds the
        ' one it replaced.
        Assert.Equal({"second"}, IO.File.ReadAllLines(Path.Combine(Backup("UserData"), "Saves", "a.sims3")))
        Assert.Equal({"first"}, IO.File.ReadAllLines(Path.Combine(Backup("UserDataArchive"), "Saves", "a.sims3")))
    End Sub

    <Fact>
    Public Sub UserdataBackupWithoutUserdata()
        If Not Isolated() Then Return
        Open()
        Main.UserdataToolStripMenuItem.PerformClick()
        ' The message is on the second-to-last line, so one more line follows it.
        Assert.StartsWith("Userdata directory not found", Lines(Lines.Count - 2))
    End Sub

    <Fact>
    Public Sub UserdataAndModsBackupDoesBoth()
        If Not Isolated() Then Return
        FillMods("first")
        ' No content is needed here, because only the file's existence in the backup is checked.
        Touch(Path.Combine(Documents, "Saves", "a.sims3"))
        Open()
        ' A single click runs both backups. The Mods folders and UserData are then checked in
        ' turn.
        Main.UserdataModsToolStripMenuItem.PerformClick()
        BackedUp(Folders, "first")
        Assert.True(IO.File.Exists(Path.Combine(Backup("UserData"), "Saves", "a.sims3")))
    End Sub

    <Fact>
    Public Sub RestoreModsPutsTheBackupBackAndArchivesTheCurrentMods()
        If Not Isolated() Then Return
        FillMods("backed up")
        Open()
        Main.ModsToolStripMenuItem.PerformClick()
        FillMods("current")
        ' The suffixed item is the Restore menu's Mods entry; the unsuffixed one, clicked above,
        ' is Backup's.
        Main.ModsToolStripMenuItem1.PerformClick()
        ' Take(4) fixes only the opening lines: one Restoring line per product, then completion.
        ' Later lines are left unchecked.
        Assert.Equal({"Restoring Sims 3 Mods", "Restoring Sims 3 World Adventures Mods", "Restoring Sims 3 High-End Loft Stuff Mods", "The task has completed"}, Lines.Take(4))
        For Each product In Products
            Assert.Equal({"backed up"}, IO.File.ReadAllLines(Path.Combine(ModsOf(product), product & ".package")))
            ' The mods that were current are not lost: the restore leaves them in that install's
            ' ModsArchive.
            Assert.Equal({"current"}, IO.File.ReadAllLines(Path.Combine(Install(product), "ModsArchive", product & ".package")))
        Next
    End Sub

    ''' <summary>Makes the restore's copy into the install's Mods fail: ModsArchive is a file, so Mods can't be renamed to it.</summary>
    Private Sub Obstruct(product As String)
        Touch(Path.Combine(Install(product), "ModsArchive"))
    End Sub

    <Fact>
    Public Sub RestoreModsGoesOnWhenACopyFails()
        If Not Isolated() Then Return
        FillMods("backed up")
        Open()
        Main.ModsToolStripMenuItem.PerformClick()
        FillMods("current")
        ' The first install is blocked only after the backup has run, so just the restore meets
        ' the obstruction.
        Obstruct(Products(0))
        Main.ModsToolStripMenuItem1.PerformClick()
        Assert.Contains("ERROR: Could not backup S3 Mods", Lines)
        ' The blocked install keeps its current mods, while the two others below still get the
        ' backed-up ones.
        Assert.Equal({"current"}, IO.File.ReadAllLines(Path.Combine(ModsOf(Products(0)), Products(0) & ".package")))
        For Each product In Products.Skip(1)
            Assert.Equal({"backed up"}, IO.File.ReadAllLines(Path.Combine(ModsOf(product), product & ".package")))
        Next
        ' The last line is matched exactly, backslashes included, whatever system runs the test.
        Assert.Equal("You can find it in Program Files\Electronic Arts if you need it", Lines.Last())
        ' Even after a failed copy the cursor ends up back at Default.
        Assert.Equal(Cursors.Default, Main.Cursor)
    End Sub

    <Fact>
    Public Sub RestoreModsOn64BitRestoresEachGameAndGoesOnWhenACopyFails()
        If Not Isolated() Then Return
        FillMods("backed up")
        OpenAs64Bit()
        Main.ModsToolStripMenuItem.PerformClick()
        FillMods("current")
        ' Here the second and third installs are blocked and the first is not.
        Obstruct(Products(1))
        Obstruct(Products(2))
        Main.ModsToolStripMenuItem1.PerformClick()
        ' Lines starting "ERROR: Could not rename" are dropped before comparing. That fixes only
        ' the order of the rest: each backup error follows its own product's Restoring line, and
        ' completion comes last.
        Assert.Equal({"Restoring Sims 3 Mods", "Restoring Sims 3 World Adventures Mods", "ERROR: Could not backup WA Mods",
                      "Restoring Sims 3 High-End Loft Stuff Mods", "ERROR: Could not backup HELS Mods", "The task has completed"},
                     Lines.Where(Function(line) Not line.StartsWith("ERROR: Could not rename")).Take(6))
        ' The unblocked first install is restored even though both later ones fail.
        Assert.Equal({"backed up"}, IO.File.ReadAllLines(Path.Combine(ModsOf(Products(0)), Products(0) & ".package")))
        Assert.Equal(Cursors.Default, Main.Cursor)
    End Sub

    <Fact>
    Public Sub RestoreModsWithoutABackupTouchesNoInstall()
        If Not Isolated() Then Return
        FillMods("current")
        Open()
        Main.ModsToolStripMenuItem1.PerformClick()
        ' With no backup taken, the very first line is already the completion message.
        Assert.Equal("The task has completed", Lines(0))
        For Each product In Products
            Assert.True(IO.File.Exists(Path.Combine(ModsOf(product), product & ".package")))
            ' No ModsArchive appears, so the current mods were never moved aside.
            Assert.False(Directory.Exists(Path.Combine(Install(product), "ModsArchive")))
        Next
    End Sub

    <Fact>
    Public Sub RestoreUserdataReplacesTheUserFolderWithTheBackup()
        If Not Isolated() Then Return
        Touch(Path.Combine(Documents, "Saves", "a.sims3"), "backed up")
        Open()
        Main.UserdataToolStripMenuItem.PerformClick()
        Touch(Path.Combine(Documents, "Saves", "a.sims3"), "current")
        ' b.sims3 is created only after the backup. Its absence after the restore shows the user
        ' folder is replaced, not merged.
        Touch(Path.Combine(Documents, "Saves", "b.sims3"))
        Main.UserdataToolStripMenuItem1.PerformClick()
        Assert.Equal("Success! The restore completed successfully!", Lines.Last())
        Assert.Equal({"backed up"}, IO.File.ReadAllLines(Path.Combine(Documents, "Saves", "a.sims3")))
        Assert.False(IO.File.Exists(Path.Combine(Documents, "Saves", "b.sims3")))
    End Sub

    <Fact>
    Public Sub RestoreUserdataWithoutABackupFails()
        If Not Isolated() Then Return
        Open()
        Main.UserdataToolStripMenuItem1.PerformClick()
        ' Only the last line is checked.
        Assert.Equal("No userdata backup could be found, restoring has failed!", Lines.Last())
    End Sub
End Class
