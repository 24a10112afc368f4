''' <summary>The Scan menu and Remove Checked Items.</summary>
Public Class ScanTests
    Inherits WindowTest

    Private ReadOnly Property Checklist As List(Of String)
        Get
            ' Copies the items as strings on each read, so it reflects the checklist at the time
            ' of the call.
            Return Main.lbc.Items.Cast(Of String).ToList()
        End Get
    End Property

    <Fact>
    Public Sub BadPackagesGoToTheChecklist()
        If Not Isolated() Then Return
        ' Bad files are spread over all three installs, one of them a disabled package inside a
        ' Packages subfolder. good.package below must not show up.
        Dim bad = {Touch(Path.Combine(ModsOf(Products(0)), "ModAuthor_GoodTasteChair.package")),
                   Touch(Path.Combine(ModsOf(Products(0)), "ModAuthor_GoodTasteTable.package")),
                   Touch(Path.Combine(ModsOf(Products(1)), "FenbeTia_LaCitraSofa.package")),
                   Touch(Path.Combine(ModsOf(Products(2)), "Packages", "x.package.disabled"))}
        Touch(Path.Combine(ModsOf(Products(2)), "good.package"))
        Open()
        Main.KnownBadPackagesToolStripMenuItem.PerformClick()
        ' Both sides are sorted before comparing, so only the set of paths matters, not the order.
        Assert.Equal(bad.OrderBy(Function(file) file), Checklist.OrderBy(Function(file) file))
        Assert.True(Main.lbc.Visible AndAlso Not Main.lb.Visible)
        ' The window height is checked as the exact number 516 while the checklist shows.
        Assert.Equal(516, Main.Height)
    End Sub

    <Fact>
    Public Sub NoBadPackages()
        If Not Isolated() Then Return
        Open()
        Main.KnownBadPackagesToolStripMenuItem.PerformClick()
        Assert.True(Main.lb.Visible)
        Assert.Equal({"No disabled or corrupted packages were detected."}, Lines)
    End Sub

    <Fact>
    Public Sub RemoveCheckedItemsDeletesOnlyTheCheckedFiles()
        If Not Isolated() Then Return
        Dim chair = Touch(Path.Combine(ModsOf(Products(0)), "ModAuthor_GoodTasteChair.package"))
        Dim disabled = Touch(Path.Combine(ModsOf(Products(0)), "x.package.disabled"))
        Open()
        Main.KnownBadPackagesToolStripMenuItem.PerformClick()
        ' The item is found by the path Touch returned, so the checklist shows full paths.
        Main.lbc.SetItemChecked(Main.lbc.Items.IndexOf(chair), True)
        Assert.Equal({"Deleted selected files!"}, Answering(AddressOf Main.btnRemove.PerformClick))
        Assert.False(IO.File.Exists(chair))
        Assert.True(IO.File.Exists(disabled))
        ' Only the checked file is deleted and dropped from the checklist; the unchecked one stays
        ' in both places.
        Assert.Equal({disabled}, Checklist)
    End Sub

    <Fact>
    Public Sub LatestPatchLogListsEveryPatchLogUnderTemp()
        If Not Isolated() Then Return
        ' The log sits in a patch subfolder of the temp path, and its lines follow the header
        ' unchanged.
        Touch(Path.Combine(Path.GetTempPath(), "patch", "rtpatch.log"), "patched 1.67", "ok")
        Open()
        Main.LatestPatchLogToolStripMenuItem.PerformClick()
        Assert.Equal({"====BEGIN PATCH LOG====", "patched 1.67", "ok"}, Lines)
    End Sub

    <Fact>
    Public Sub NoPatchLog()
        If Not Isolated() Then Return
        Open()
        Main.LatestPatchLogToolStripMenuItem.PerformClick()
        Assert.Equal({"====BEGIN PATCH LOG====", "No patch log could be found within your Temporary files"}, Lines)
    End Sub

    <Fact>
    Public Sub ComputerSpecsListsTheDeviceConfig()
        If Not Isolated() Then Return
        Touch(Path.Combine(Documents, "DeviceConfig.log"), "CPU: 2 cores", "GPU: none")
        Open()
        Main.ComputerSpecsToolStripMenuItem.PerformClick()
        Assert.Equal({"====BEGIN HARDWARE/SETTINGS SPECIFICATIONS====", "CPU: 2 cores", "GPU: none"}, Lines)
    End Sub

    <Fact>
    Public Sub NoComputerSpecs()
        If Not Isolated() Then Return
        Open()
        Main.ComputerSpecsToolStripMenuItem.PerformClick()
        ' Skip(1) leaves the first line unchecked.
        Assert.Equal({"The resource read to gather this information is not available", "on your system. This is nothing to worry about."}, Lines.Skip(1))
    End Sub

    ''' <summary>Runs Conflicting Software while processes of these names run.</summary>
    Private Function Conflicts(ParamArray names As String()) As List(Of String)
        ' Every process is started before Open, so they all exist while the scan runs.
        Dim programs = names.Select(AddressOf Running).ToList()
        Try
            Open()
            Main.ConflictingSoftwareToolStripMenuItem.PerformClick()
            ' Lines is evaluated before Finally kills the processes.
            Return Lines
        Finally
            programs.ForEach(Sub(program) program.Kill())
        End Try
    End Function

    <Fact>
    Public Sub ConflictingSoftwareNamesTheProgramRunning()
        If Not Isolated() Then Return
        Assert.Equal({"===CONFLICTING SOFTWARE SCANNER===", "CloneCD: This program has known incompatibities with TS3"}, Conflicts("clonecd"))
    End Sub

    <Fact>
    Public Sub ConflictingSoftwareNamesOnlyTheFirstOfTwo()
        If Not Isolated() Then Return
        ' With both running, only Daemon Tools is named, though clonecd was started first.
        Assert.Equal({"===CONFLICTING SOFTWARE SCANNER===", "Daemon Tools: This program has known incompatibities with TS3"}, Conflicts("clonecd", "daemon"))
    End Sub

    <Fact>
    Public Sub NoConflictingSoftware()
        If Not Isolated() Then Return
        Assert.Equal({"===CONFLICTING SOFTWARE SCANNER===", "No known program conflicts detected"}, Conflicts())
    End Sub

    <Fact>
    Public Sub CoreModConflictsGoToTheChecklist()
        If Not Isolated() Then Return
        ' Select's index places the six files by i Mod 3, that is, in installs 0, 1, 2, 0, 1, 2.
        Dim core = {"awesome.package", "BlueScreenCASscreenjimTNW.package", "Tunable Core Engine.package", "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package",
                    "CORE_UI_CASsliders_WA_HEL_110_25_31.package", "CORE_UI_CASsliders_WA_18_23.package"}.Select(Function(name, i) Touch(Path.Combine(ModsOf(Products(i Mod 3)), name))).ToList()
        ' aweconf.package sits beside them but must not reach the checklist.
        Touch(Path.Combine(ModsOf(Products(0)), "aweconf.package"))
        Open()
        Main.CoreModConflictsToolStripMenuItem.PerformClick()
        Assert.Equal(core.OrderBy(Function(file) file), Checklist.OrderBy(Function(file) file))
        Assert.True(Main.lbc.Visible)
    End Sub

    <Fact>
    Public Sub NoCoreModConflicts()
        If Not Isolated() Then Return
        Open()
        Main.CoreModConflictsToolStripMenuItem.PerformClick()
        Assert.Equal({"Core mod scan complete...", "No core mod conflicts found."}, Lines)
    End Sub
End Class
