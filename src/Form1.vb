' Windows Forms front end of a repair and diagnostics tool for the game. Each menu handler works
' on the install folders read from the registry and on the game's user folder under My Documents,
' and reports into the items of lb or lbc. Form1_Load fills the six install-path fields and checks
' btn32 or btn64. Every later scan, move or launch reads those fields through whichever of the two
' is checked, so Load must run first. Handlers call one another through PerformClick and use the
' flags conflict and patcher to change how the called handler writes: GenerateLog runs the
' conflicting-software scan inline, and the clean-patch and safe-mode handlers run the cache
' cleaner without it clearing their output. Backups, restores and some list handling go to backup,
' restore and UiHelper, while scans that feed lbc leave the deleting to btnRemove_Click.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Runs once as the form loads, before any menu item can be used. It is the only place that
    ''' sets s3, wa, hels and their 64 counterparts and picks btn32 or btn64, so every other handler
    ''' depends on it.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Height = 475
        ' gets sims 3 install dirs
        ' avoids errors if they are not installed.

        '''''''''''''''''''''''' REGISTRY READS FOR S3 ''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Sets the primary registry read locations for 32 and 64 bit systems.

        'Checks if the game is running before we try axing some possible files
        'Attempt to handle missing reg resource files

        'check for the game runnin
        On Error Resume Next
        ' GetProcessesByName matches the process name without its .exe extension. It returns an
        ' empty array, not Nothing, when nothing matches, so Count is 0 whenever the game is not
        ' running.
        Dim ts3Running() As Process = System.Diagnostics.Process.GetProcessesByName("TS3")
        On Error Resume Next
        ' Me.Close is an ordinary method call and the rest of Load still runs after it, so the
        ' registry reads and the bitness choice below happen even after the warning is shown.
        If ts3Running.Count() <> 0 Then
            MsgBox("The Sims 3 is currently running, please close it and try again", MsgBoxStyle.Exclamation)
            Me.Close()
        End If

        'check for the game runnin
        On Error Resume Next
        ' The same check for the second process name. Both checks run, so with both processes up
        ' the user sees two messages before the form closes.
        Dim ts3WaRunning() As Process = System.Diagnostics.Process.GetProcessesByName("TS3EP01")
        On Error Resume Next
        If ts3WaRunning.Count() <> 0 Then
            MsgBox("The Sims 3 World Adventures is currently running, please close it and try again", MsgBoxStyle.Exclamation)
            Me.Close()
        End If

        On Error Resume Next
        ' Once run, On Error Resume Next covers every later statement in this procedure, so a
        ' failing read leaves its field as it was and execution moves to the next line.
        ' Registry.GetValue returns Nothing when the key is absent, and returns the third argument
        ' when the key exists without the value. Either way a product that isn't installed leaves
        ' its field Nothing. Wow6432Node is the key under which 64-bit Windows keeps the Software
        ' entries of 32-bit programs.
        s364 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Sims\The Sims 3", "Install Dir", Nothing)

        On Error Resume Next
        ' The plain SOFTWARE key is read into s3 on every system. Which of s3 and s364 later code
        ' uses is decided only by btn32 and btn64 below, not by which read succeeded.
        s3 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3", "Install Dir", Nothing)


        '''''''''''''''''''''''' REGISTRY READS FOR WA ''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next
        ' wa and wa64 follow the same pairing for the second product key. The two reads write
        ' separate fields, so their order does not matter.
        wa = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3 World Adventures", "Install Dir", Nothing)


        On Error Resume Next
        wa64 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Sims\The Sims 3 World Adventures", "Install Dir", Nothing)


        '''''''''''''''''''''''' REGISTRY READS FOR HELS ''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next
        ' hels64 and hels hold the third key's install folder and pair with btn64 and btn32 like
        ' the others.
        hels64 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Sims\The Sims 3 High-End Loft Stuff", "Install Dir", Nothing)

        On Error Resume Next
        hels = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3 High-End Loft Stuff", "Install Dir", Nothing)

        ' The bitness choice rests only on whether the x86 Program Files folder exists on drive C,
        ' not on the registry results. For example, on a 64-bit system where only s3 was filled,
        ' btn64 is still chosen, and later handlers read s364, wa64 and hels64, which are Nothing.
        If My.Computer.FileSystem.DirectoryExists("C:\Program Files (x86)") Then
            ' btn32, btn64, conflict and patcher sit at x 501 to 520, past the 437-pixel client
            ' width. They are never seen and serve only as state flags that the menu handlers
            ' read. They are radio buttons in one container, so checking one clears the other.
            btn64.Checked = True
        Else
            btn32.Checked = True
        End If

        lb.Items.Add("All components loaded successfully")


    End Sub




    ''' <summary>
    ''' Deletes the game's cache packages, WorldCaches folders and thumbnail packages under My
    ''' Documents, listing each path before deleting it. It runs from the menu, or through
    ''' PerformClick from the clean-patch and safe-mode handlers, which check patcher first so that
    ''' their earlier lines stay in lb.
    ''' </summary>
    Private Sub ClearCachesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearCachesToolStripMenuItem.Click
        UiHelper.log()
        ' With patcher checked, the caller's lines are kept and this report is appended below
        ' them. Otherwise lb starts empty. The two header lines are added in both cases.
        If patcher.Checked = False Then lb.Items.Clear()
        lb.Items.Add("Initialize cache cleaner")
        lb.Items.Add("The following files have been deleted:")
        Me.Cursor = Cursors.WaitCursor


        'scriptCache (first gen)
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\scriptCache.package")
            ' Each path is listed before DeleteFile runs. DeletePermanently bypasses the Recycle
            ' Bin, and OnlyErrorDialogs shows a dialog only if a deletion fails. No On Error or
            ' Try covers these loops, so an exception from the file system stops the handler at
            ' that point, leaving the wait cursor set.
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        'objectCacheId? (first gen)
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\simCompositorCache.package")
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        'compositeCache (first gen)
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\compositorCache.package")
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        'cas cache (second gen)
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\CASPartCache.package")
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        'Clean the new world file
        For Each f As String In My.Computer.FileSystem.GetDirectories(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\WorldCaches")
            ' WorldCaches is searched as a directory rather than a file and removed whole with its
            ' contents. Unlike the cache packages, it is sent to the Recycle Bin and can still be
            ' recovered.
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteDirectory(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Next


        'thumbnail caches
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\Thumbnails\CASThumbnails.package")
            ' The two thumbnail packages sit one level deeper, in Thumbnails, and are deleted
            ' permanently like the cache packages above.
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\Thumbnails\ObjectThumbnails.package")
            lb.Items.Add(f)
            My.Computer.FileSystem.DeleteFile(f, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' The cursor is restored only after every loop has run. The closing lines are added even
        ' when nothing matched, so an empty run shows just the two header lines and these two.
        Me.Cursor = Cursors.Default
        lb.Items.Add("...")
        lb.Items.Add("The operation completed successfully!")

    End Sub
    ''' <summary>
    ''' sw and sr are form-level StreamWriter and StreamReader fields shared by every handler that
    ''' writes or reads a file. Each use assigns a new stream and closes it after its loop, so a
    ''' field holds only the most recent stream.
    ''' </summary>
    Dim sw As StreamWriter
    Dim sr As StreamReader
    ''' <summary>
    ''' Install folders read in Form1_Load: the 64-suffixed ones from the Wow6432Node keys, the
    ''' others from the plain SOFTWARE keys. Each stays Nothing when its key was missing. Joining a
    ''' suffix with + then yields only the suffix, for example Nothing + "\Mods" gives "\Mods", a
    ''' path at the root of the current drive.
    ''' </summary>
    Dim s3, wa, s364, wa64 As String
    ''' <summary>
    ''' Third install pair. Every handler that uses s3 and wa for a bitness also uses the hels field
    ''' of that bitness.
    ''' </summary>
    Dim hels, hels64 As String


    ''' <summary>
    ''' Builds the full diagnostic report in lb, section by section, in the order its contents list
    ''' announces: crash log, conflicting software, flagged packages, patch log, version files,
    ''' device config, options, DLL and Resource.cfg locations, core mods and Mods folders. It ends
    ''' with the caches currently present. File contents are copied line by line into lb, so the
    ''' whole report can then be written out by SaveLogToolStripMenuItem_Click.
    ''' </summary>
    Private Sub GenerateLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateLogToolStripMenuItem.Click
        UiHelper.log()
        Me.Cursor = Cursors.WaitCursor
        lb.Items.Clear()
        lb.Items.Add("Contents:")
        lb.Items.Add("- Errors")
        lb.Items.Add("- Conflicting Software")
        lb.Items.Add("- Disabled/Broken Packages")
        lb.Items.Add("- Patch Errors")
        lb.Items.Add("- Game Version")
        lb.Items.Add("- Setting/Hardware Config")
        lb.Items.Add("- Options")
        lb.Items.Add("- Mod Framework Library Location")
        lb.Items.Add("- Resource.cfg locations/contents")
        lb.Items.Add("- Core Mod Config")
        lb.Items.Add("- Mod Folder Setup")
        lb.Items.Add("~~~~~~~~~~~~~~~~~~~~~~~")
        'adds a small gap
        lb.Items.Add("   ")

        'BEGIN CRITICAL ERRORS SCAN
        lb.Items.Add("====BEGIN CRITCIAL ERRORS====")

        ' DiscFailure.log is read only when it exists. Its lines go into the report unchanged, and
        ' the no-errors line appears only when the file is absent.
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DiscFailure.log") = True Then
            lb.Items.Add("DiskFailure log detected! Contents displayed below")
            sr = New System.IO.StreamReader(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DiscFailure.log")
            ' Peek returns -1 at the end of the stream, so the loop reads every line. An empty
            ' file adds no lines but still counts as detected by the message above.
            While sr.Peek > -1
                lb.Items.Add(sr.ReadLine())
            End While
            sr.Close()
        Else
            lb.Items.Add("No critical errors found")

        End If
        'END CRITICAL ERROR SCAN
        'BEGIN CONFLICTING PROGS SCAN

        conflict.Checked = True 'hides extra results
        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN CONFLICTING SOFTWARE====")
        ' PerformClick runs ConflictingSoftwareToolStripMenuItem_Click inline before returning.
        ' With conflict checked, that handler neither clears lb nor adds its own header or cursor
        ' changes, so its single result line lands under this section. conflict is reset right
        ' after, so a direct menu click still behaves normally.
        ConflictingSoftwareToolStripMenuItem.PerformClick()

        conflict.Checked = False 'returns to normal options
        'END Conflicting progs scan
        'BEGIN broken packages scan

        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN BROKEN/DISABLED PACKAGES====")
        lb.Items.Add("The following files should be removed:")

        'Disabled and known bad Mods

        If btn32.Checked = True Then
            ' The first On Error Resume Next reached stays active for the rest of GenerateLog,
            ' since no other On Error statement follows. From here on, any failing search, read or
            ' rename, such as a GetFiles call on a Nothing install folder, is passed over and the
            ' report continues.
            On Error Resume Next
            ' SearchAllSubDirectories walks the whole install tree, and each file name is compared
            ' whole with =. A copy renamed with an extra suffix before .package therefore does not
            ' match any of the three names.
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                ' GetExtension returns the text from the last dot, so Chair.package.disabled gives
                ' ".disabled" and is reported, while Chair.disabled.package gives ".package" and
                ' is not.
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next


            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next
        End If

        ' Only one of the two blocks runs, per the choice made in Form1_Load. The 64 block repeats
        ' the same tests on s364, wa64 and hels64.
        If btn64.Checked = True Then
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next


            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lb.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lb.Items.Add(f)
            Next


        End If

        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN PATCH LOG====")
        ' Temp is searched with all its subfolders, so every rtpatch.log found is appended in
        ' turn, with no line marking where one file ends and the next begins.
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.Temp, FileIO.SearchOption.SearchAllSubDirectories, "rtpatch.log")
            sr = New System.IO.StreamReader(f)
            While sr.Peek > -1
                lb.Items.Add(sr.ReadLine())
            End While
            sr.Close()
        Next
        ' This line is added whether or not any log was found, so an empty section shows just the
        ' header and this line.
        lb.Items.Add("End of patch log, If there is nothing before this then no patch log exists.")


        'Define //MyDoc//+ Version.tag file
        'Sims3 tags your version to MyDocs instead of the intstall dir
        'check for //MyDoc//+Version.tag
        '
        'Define WA\Game\Bin\skuversion.txt
        'If exists, rename Version.tag -> Version.txt
        'read, save as such to log, rename to old name

        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN GAME VERSION====")

        ' The version file is read under the .txt name and renamed back just below, so the folder
        ' ends the run holding Version.tag as it started.
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.tag") = True Then
            ' RenameFile takes only the new file name, not a path, so the file stays in the same
            ' folder.
            My.Computer.FileSystem.RenameFile(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.tag", "Version.txt")
            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.txt") = True Then
                sr = New System.IO.StreamReader(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If

        ' This runs whether or not the block above did, so any Version.txt in the folder,
        ' including the one just read, is turned back into Version.tag.
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.txt") = True Then My.Computer.FileSystem.RenameFile(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Version.txt", "Version.tag")

        If btn32.Checked = True Then
            ' TCC_Version.txt is looked for only in the Caches subfolder of the second product's
            ' install folder, wa or wa64 depending on bitness.
            If My.Computer.FileSystem.FileExists(wa + "\Caches\TCC_Version.txt") = True Then
                sr = New System.IO.StreamReader(wa + "\Caches\TCC_Version.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If
        If btn64.Checked = True Then
            If My.Computer.FileSystem.FileExists(wa64 + "\Caches\TCC_Version.txt") = True Then
                sr = New System.IO.StreamReader(wa64 + "\Caches\TCC_Version.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If

        If btn32.Checked = True Then
            ' skuversion.txt is read from Game\Bin of the second and then the third install
            ' folder. The lines carry no label, so the report does not say which folder each came
            ' from.
            If My.Computer.FileSystem.FileExists(wa + "\Game\Bin\skuversion.txt") = True Then
                sr = New System.IO.StreamReader(wa + "\Game\Bin\skuversion.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If
        If btn64.Checked = True Then
            If My.Computer.FileSystem.FileExists(wa64 + "\Game\Bin\skuversion.txt") = True Then
                sr = New System.IO.StreamReader(wa64 + "\Game\Bin\skuversion.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If

        If btn32.Checked = True Then
            If My.Computer.FileSystem.FileExists(hels + "\Game\Bin\skuversion.txt") = True Then
                sr = New System.IO.StreamReader(hels + "\Game\Bin\skuversion.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If
        If btn64.Checked = True Then
            If My.Computer.FileSystem.FileExists(hels64 + "\Game\Bin\skuversion.txt") = True Then
                sr = New System.IO.StreamReader(hels64 + "\Game\Bin\skuversion.txt")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            End If
        End If

        'device config is only shown if present
        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN HARDWARE/SETTINGS SPECIFICATIONS====")

        ' DeviceConfig.log and Options.ini are copied line by line when they exist. A missing file
        ' leaves only its section header.
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DeviceConfig.log") = True Then
            sr = New System.IO.StreamReader(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DeviceConfig.log")
            While sr.Peek > -1
                lb.Items.Add(sr.ReadLine())
            End While
            sr.Close()
        End If
        'options.ini location
        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN GAME EXTERNAL OPTIONS====")

        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Options.ini") = True Then
            sr = New System.IO.StreamReader(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\Options.ini")
            While sr.Peek > -1
                lb.Items.Add(sr.ReadLine())
            End While
            sr.Close()
        End If

        lb.Items.Add("   ")
        ' The three expected paths are fixed text shown for comparison. They are not built from
        ' s3, wa or hels.
        lb.Items.Add("====BEGIN CUSTOM MOD FRAMWORK LIBRARY LOCATIONS====")
        lb.Items.Add("Should Like Like This:")
        lb.Items.Add("C:\Program Files\Electronic Arts\The Sims 3\Game\Bin\d3dx9_31.dll")
        lb.Items.Add("C:\Program Files\Electronic Arts\The Sims 3 World Adventures\Game\Bin\d3dx9_31.dll")
        lb.Items.Add("C:\Program Files\Electronic Arts\The Sims 3 High-End Loft Stuff\Game\Bin\d3dx9_31.dll")
        lb.Items.Add("   ")
        lb.Items.Add("Your configuration looks like this:")

        If btn32.Checked = True Then
            On Error Resume Next
            ' With the DLL name as the pattern, GetFiles returns every copy at any depth under the
            ' folder, so each copy adds one line and a folder without one adds nothing.
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
        End If


        If btn64.Checked = True Then
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "d3dx9_31.dll")
                lb.Items.Add(f)
            Next
        End If

        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN RESOURCE.CFG FILE LOCATIONS====")
        If btn32.Checked = True Then
            On Error Resume Next
            ' The same search for Resource.cfg. Each install folder can report several copies, one
            ' line per path found.
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
        End If
        If btn64.Checked = True Then

            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "Resource.cfg")
                lb.Items.Add(f)
            Next
        End If


        'Core mods check
        'options queries and core mods located !

        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN CORE MOD CONFIG====")
        lb.Items.Add("Detects the locations of Awesome.package, Aweconf.package + Misc Core Mods")
        'you know what they are
        If btn32.Checked = True Then
            On Error Resume Next
            ' The same whole-tree walk as the flagged-package check, against seven exact names.
            ' aweconf.package is matched here, but CoreModConflictsToolStripMenuItem_Click, which
            ' collects similar names into lbc, does not match it.
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)

            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)
            Next

        End If
        '64bit version
        If btn64.Checked = True Then

            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lb.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "aweconf.package" Then lb.Items.Add(f)
            Next
        End If
        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN MOD FOLDER SETUP====")
        'determine mod folder existance
        If btn32.Checked = True Then
            ' The labels name product folders, but the tested paths are built from s3, wa and hels
            ' plus \Mods. A line reads True only when the folder read from the registry has a Mods
            ' subfolder.
            If My.Computer.FileSystem.DirectoryExists(s3 + "\Mods") = True Then
                lb.Items.Add("'The Sims 3\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3\Mods' Folder Exists = False")
            End If
            If My.Computer.FileSystem.DirectoryExists(wa + "\Mods") = True Then
                lb.Items.Add("'The Sims 3 World Adventures\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3 World Adventures\Mods' Folder Exists = False")
            End If
            If My.Computer.FileSystem.DirectoryExists(hels + "\Mods") = True Then
                lb.Items.Add("'The Sims 3 High-End Loft Stuff\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3 High-End Loft Stuff' Folder Exists = False")
            End If
            lb.Items.Add("   ")
        End If
        '64bit check mod folders
        If btn64.Checked = True Then
            If My.Computer.FileSystem.DirectoryExists(s364 + "\Mods") = True Then
                lb.Items.Add("'The Sims 3\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3\Mods' Folder Exists = False")
            End If
            If My.Computer.FileSystem.DirectoryExists(wa64 + "\Mods") = True Then
                lb.Items.Add("'The Sims 3 World Adventures\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3 World Adventures\Mods' Folder Exists = False")
            End If
            If My.Computer.FileSystem.DirectoryExists(hels64 + "\Mods") = True Then
                lb.Items.Add("'The Sims 3 High-End Loft Stuff\Mods' Folder Exists = True")
            Else : lb.Items.Add("'The Sims 3 High-End Loft Stuff\Mods' Folder Exists = False")
            End If
            lb.Items.Add("   ")
        End If


        lb.Items.Add("   ")
        lb.Items.Add("====BEGIN CACHE FILES CURRENTLY PRESENT====")
        'scriptCache (first gen)
        On Error Resume Next
        ' These loops list the same cache files that ClearCachesToolStripMenuItem_Click deletes.
        ' Nothing is removed here.
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\scriptCache.package")
            lb.Items.Add(f)
        Next


        'objectCacheId? (first gen)
        On Error Resume Next
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\simCompositorCache.package")
            lb.Items.Add(f)
        Next


        'compositeCache (first gen)
        On Error Resume Next
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\compositorCache.package")
            lb.Items.Add(f)
        Next


        'cas cache (second gen)
        On Error Resume Next
        For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\CASPartCache.package")
            lb.Items.Add(f)
        Next


        'new world cache files
        If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\WorldCaches") = True Then
            On Error Resume Next
            ' The WorldCaches files and both thumbnail packages are listed only when the
            ' WorldCaches folder exists. Without that folder, the thumbnails are not reported even
            ' if they are present.
            For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\WorldCaches\*.*")
                lb.Items.Add(f)
            Next

            'CAS and object thumbs

            For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\Thumbnails\CASThumbnails.package")
                lb.Items.Add(f)
            Next


            For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchTopLevelOnly, "Electronic Arts\The Sims 3\Thumbnails\ObjectThumbnails.package")
                lb.Items.Add(f)
            Next
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Looks for running processes by fixed names and reports one known conflict. Run from the
    ''' menu, it clears lb, adds its header and shows the wait cursor. Run from GenerateLog with
    ''' conflict checked, it adds only its result line.
    ''' </summary>
    Private Sub ConflictingSoftwareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConflictingSoftwareToolStripMenuItem.Click

        If conflict.Checked = False Then
            Me.Cursor = Cursors.WaitCursor
            UiHelper.log()
            lb.Items.Clear()
        End If
        ' All nine lookups run before any test. Each returns an empty array when no process has
        ' that name.
        Dim NortonP() As Process = System.Diagnostics.Process.GetProcessesByName("ccapp")
        Dim DaemonP() As Process = System.Diagnostics.Process.GetProcessesByName("daemon")
        Dim Alcohol120B() As Process = System.Diagnostics.Process.GetProcessesByName("alcohol_")
        Dim Alcohol120() As Process = System.Diagnostics.Process.GetProcessesByName("Alcohol")
        Dim CloneCDP() As Process = System.Diagnostics.Process.GetProcessesByName("clonecd")
        Dim CloneCDTrayP() As Process = System.Diagnostics.Process.GetProcessesByName("clonecdtray")
        Dim PhantomCDP() As Process = System.Diagnostics.Process.GetProcessesByName("pcdservice")
        Dim NeroImageP() As Process = System.Diagnostics.Process.GetProcessesByName("ImageDrive")
        Dim VeritasP() As Process = System.Diagnostics.Process.GetProcessesByName("tfswctrl")


        If conflict.Checked = False Then lb.Items.Add("===CONFLICTING SOFTWARE SCANNER===")
        ' The Else chain stops at the first array that is not empty, so at most one program is
        ' reported. For example, with the first and second processes both running, only the first
        ' line appears. The fallback line appears only when all nine arrays are empty.
        If NortonP.Count <> 0 Then
            lb.Items.Add("Norton 360/Internet Security: This program has known incompatibities with TS3")
        Else : If DaemonP.Count <> 0 Then
                lb.Items.Add("Daemon Tools: This program has known incompatibities with TS3")
            Else : If Alcohol120B.Count <> 0 Then
                    lb.Items.Add("Alcohol 120%: This program has known incompatibities with TS3")
                Else : If Alcohol120.Count <> 0 Then
                        lb.Items.Add("Alcohol 120%: This program has known incompatibities with TS3")
                    Else : If CloneCDP.Count <> 0 Then
                            lb.Items.Add("CloneCD: This program has known incompatibities with TS3")
                        Else : If CloneCDTrayP.Count <> 0 Then
                                lb.Items.Add("CloneCD Tray: This program has known incompatibities with TS3")
                            Else : If PhantomCDP.Count <> 0 Then
                                    lb.Items.Add("Phantom CD: This program has known incompatibities with TS3")
                                Else : If NeroImageP.Count <> 0 Then
                                        lb.Items.Add("Nero Image Drive: This program has known incompatibities with TS3")
                                    Else : If VeritasP.Count <> 0 Then
                                            lb.Items.Add("Veritas DLA: This program has known incompatibities with TS3")
                                        Else
                                            lb.Items.Add("No known program conflicts detected")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The cursor is left alone when conflict is checked, so GenerateLog keeps its wait cursor
        ' until the whole report is done.
        If conflict.Checked = False Then Me.Cursor = Cursors.Default
    End Sub



    ''' <summary>
    ''' Writes the visible list to TS3LOG.txt on the Desktop, one item per line. lb.Visible decides
    ''' the source: lb's items when it is shown, otherwise lbc's.
    ''' </summary>
    Private Sub SaveLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogToolStripMenuItem.Click
        'dumps window contents to desktop
        If lb.Visible = True Then
            ' The StreamWriter(path) constructor creates the file or overwrites an existing one,
            ' so each save replaces the previous log instead of appending to it.
            sw = New System.IO.StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop + "\TS3LOG.txt")
            For i = 0 To lb.Items.Count - 1

                ' WriteLine(Object) writes the item's ToString text. The scanners add plain path
                ' strings, so paths come out exactly as listed.
                sw.WriteLine(lb.Items.Item(i))
            Next

            sw.Close()
        Else
            'dumps checklistbox contents to desktop
            sw = New System.IO.StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop + "\TS3LOG.txt")
            For i = 0 To lbc.Items.Count - 1

                sw.WriteLine(lbc.Items.Item(i))
            Next

            sw.Close()
        End If
        MsgBox("Your Logfile Has Been Saved To The Desktop")
    End Sub

    ''' <summary>
    ''' Empties whichever list is visible, using the same lb.Visible test as the save handler.
    ''' </summary>
    Private Sub ClearLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearLogToolStripMenuItem.Click
        If lb.Visible = True Then
            lb.Items.Clear()
        Else : lbc.Items.Clear()
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears caches, moves each Mods folder out of the install folders into the backup folder on
    ''' drive C, backs up the user folder and starts the launcher. patcher is checked first and
    ''' cleared only at the end, so the cache cleaner's report stays in lb with this handler's
    ''' lines.
    ''' </summary>
    Private Sub CleanPatchGameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CleanPatchGameToolStripMenuItem.Click
        UiHelper.log()
        patcher.Checked = True
        ' lb is cleared once here. ClearCaches then appends to it, because patcher is already
        ' checked.
        lb.Items.Clear()
        lb.Items.Add("Initializing clean patch process...")
        Me.Cursor = Cursors.WaitCursor
        ' ClearCaches runs to completion inside this call, so the caches are gone before any Mods
        ' folder is moved.
        ClearCachesToolStripMenuItem.PerformClick()


        'Building delete mods tree
        'This is an attempt to reduce disk cleanup time for users with kadzillions of mods that take a low of time to remove and confuse the hell out of casual users
        'we just create a directory, move their mods out
        'end user notified of what is happening via gui
        'creates a backup directory for the sims 3 folder

        lb.Items.Add("Creating mods backup directories...")
        ' CreateDirectory does nothing if the folder already exists. An earlier backup is kept: each
        ' move below replaces only the backup of a Mods folder that is there to take its place.
        My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup")
        My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup\Mods")
        lb.Items.Add("Success!")

        'move mods to mod folder
        'add check for directories in HEL and WA - if not present does not have it installed so skips it
        lb.Items.Add("Moving mods...")
        If btn32.Checked = True Then
            ' Each Mods folder is moved on its own, whichever of the others exist.
            If My.Computer.FileSystem.DirectoryExists(wa + "\Mods") = True Then
                Try
                    ' MoveDirectory takes the whole Mods folder out of the install. The game then
                    ' starts without mods until they are moved back. Into an existing folder it would
                    ' merge the two and throw on files of the same name, so the earlier backup that
                    ' this one replaces goes first.
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_WA") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_WA", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(wa + "\Mods", "C:\TheSims3.Backup\Mods_WA")
                Catch
                    lb.Items.Add("ERROR: Could not move WA Mods directory")
                End Try
            End If
            If My.Computer.FileSystem.DirectoryExists(s3 + "\Mods") = True Then
                Try
                    ' The same replace-then-move step for the first product's Mods into Mods_S3. A
                    ' failure in either the delete or the move adds one error line, and the next
                    ' folder is still tried.
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_S3") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_S3", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(s3 + "\Mods", "C:\TheSims3.Backup\Mods_S3")
                Catch
                    lb.Items.Add("ERROR: Could not move S3 Mods directory")
                End Try
            End If
            If My.Computer.FileSystem.DirectoryExists(hels + "\Mods") = True Then
                Try
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_HELS") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_HELS", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(hels + "\Mods", "C:\TheSims3.Backup\Mods_HELS")
                Catch
                    lb.Items.Add("ERROR: Could not move HELS Mods directory")
                End Try
            End If
        End If

        ' The 64 block uses the same Mods_WA, Mods_S3 and Mods_HELS names as the 32 block. Only
        ' one block runs, so within one run they cannot collide.
        If btn64.Checked = True Then
            If My.Computer.FileSystem.DirectoryExists(wa64 + "\Mods") = True Then
                Try
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_WA") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_WA", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(wa64 + "\Mods", "C:\TheSims3.Backup\Mods_WA")
                Catch
                    lb.Items.Add("ERROR: Could not move WA64 Mods directory")
                End Try
            End If
            If My.Computer.FileSystem.DirectoryExists(s364 + "\Mods") = True Then
                Try
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_S3") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_S3", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(s364 + "\Mods", "C:\TheSims3.Backup\Mods_S3")
                Catch
                    lb.Items.Add("ERROR: Could not move S364 Mods directory")
                End Try
            End If
            If My.Computer.FileSystem.DirectoryExists(hels64 + "\Mods") = True Then
                Try
                    If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_HELS") Then My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\Mods_HELS", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.MoveDirectory(hels64 + "\Mods", "C:\TheSims3.Backup\Mods_HELS")
                Catch
                    lb.Items.Add("ERROR: Could not move HELS64 Mods directory")
                End Try
            End If
        End If

        lb.Items.Add("Backing up Sims 3 Userdata")
        ' manage_old_userdata is called before userdatabackup, the same order used by the userdata
        ' backup menu handlers.
        backup.manage_old_userdata()
        backup.userdatabackup()
        lb.Items.Add("Success!")
        Me.Cursor = Cursors.Default

        lb.Items.Add("The process has completed, the TS3 launcher will now open")

        ' Only the launcher start is inside this Try. A failure there adds one line to lb, and the
        ' success lines and message box below still follow.
        Try
            ' The first launcher found wins, checked in the order hels, wa, s3. Shell starts it
            ' minimized with focus and returns without waiting for it to exit.
            If btn32.Checked = True Then
                If My.Computer.FileSystem.FileExists(hels + "\game\bin\S3Launcher.exe") = True Then
                    Shell(hels + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                ElseIf My.Computer.FileSystem.FileExists(wa + "\game\bin\S3Launcher.exe") = True Then
                    Shell(wa + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                ElseIf My.Computer.FileSystem.FileExists(s3 + "\game\bin\S3Launcher.exe") = True Then
                    Shell(s3 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                Else : lb.Items.Add("Could not locate launcher, please do so manually")
                End If
            End If

            If btn64.Checked = True Then
                If My.Computer.FileSystem.FileExists(hels64 + "\game\bin\S3Launcher.exe") = True Then
                    Shell(hels64 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                ElseIf My.Computer.FileSystem.FileExists(wa64 + "\game\bin\S3Launcher.exe") = True Then
                    Shell(wa64 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                ElseIf My.Computer.FileSystem.FileExists(s364 + "\game\bin\S3Launcher.exe") = True Then
                    Shell(s364 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
                Else : lb.Items.Add("Could not locate launcher, please do so manually")
                End If
            End If


        Catch
            lb.Items.Add("ERROR: Could not load the launcher, please do so manually")
        End Try
        lb.Items.Add("The process completed successfully!")
        ' patcher is cleared so that a later direct Clear Caches click empties lb again.
        patcher.Checked = False
        MsgBox("The process completed successfully!")
    End Sub


    ''' <summary>
    ''' Finds awesome.package and aweconf.package anywhere under each install folder of the chosen
    ''' bitness and deletes them with no confirmation step, listing each path first.
    ''' </summary>
    Private Sub DeleteAwesomewareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAwesomewareToolStripMenuItem.Click
        UiHelper.log()
        lb.Items.Clear()

        If btn32.Checked = True Then

            '32 bit directories
            lb.Items.Add("Searching for Awesomeware in 32bit filesystem...")
            lb.Items.Add("Found and removed the following files:")
            'awesome
            On Error Resume Next
            ' DeleteFile with only a path deletes without using the Recycle Bin. Each path is
            ' listed before its delete runs, and under On Error Resume Next a failed delete is
            ' passed over, so the list shows every file found.
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'awesome
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            ' For the third folder aweconf is searched before awesome, the reverse of the first
            ' two. The order changes only the order of the listed paths.
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'awesome
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next

        End If

        If btn64.Checked = True Then
            lb.Items.Add("Searching for Awesomeware in 64bit filesystem...")
            lb.Items.Add("Found and removed the following files:")

            'awesome
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'awesome
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'aweconf
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "aweconf.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next
            'awesome
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "awesome.package")
                lb.Items.Add(f)
                My.Computer.FileSystem.DeleteFile(f)
            Next

        End If
        lb.Items.Add(" ")
        lb.Items.Add("Completed search for Awesomemod files. All listed files have been removed!")

    End Sub

    ''' <summary>
    ''' Renames the user folder aside, then starts the launcher so the game can build a new one. The
    ''' launcher step runs whether the rename succeeded, failed or found no folder.
    ''' </summary>
    Private Sub CreateNewUserdataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewUserdataToolStripMenuItem.Click
        UiHelper.log()
        lb.Items.Clear()
        lb.Items.Add("Refresh Userdata Initilized")
        lb.Items.Add("Rename previous UserData to 'The Sims 3 (OLD)'...")

        ' Renaming keeps the old saves aside so the game can build a fresh folder. RenameDirectory
        ' throws when a folder named "The Sims 3 (OLD)" already exists, and both are then kept.
        If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3") = True Then
            Try
                ' RenameDirectory takes only the new name, so the old folder stays in the same
                ' parent folder beside where the new one will be created.
                My.Computer.FileSystem.RenameDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3", "The Sims 3 (OLD)")
                lb.Items.Add("Success!")
                lb.Items.Add("The game will now launch to regenerate new save files")
            Catch
                lb.Items.Add("ERROR: Could not rename UserData to 'The Sims 3 (OLD)'")
            End Try

        Else
            lb.Items.Add("Failed")
            lb.Items.Add("Could not locate UserData, this can occur on non-English installations")


        End If

        ' The launcher is looked up in the same hels, wa, s3 order as in the clean-patch handler.
        ' Here Shell is not inside a Try.
        If btn32.Checked = True Then
            If My.Computer.FileSystem.FileExists(hels + "\game\bin\S3Launcher.exe") = True Then
                Shell(hels + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa + "\game\bin\S3Launcher.exe") = True Then
                Shell(wa + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s3 + "\game\bin\S3Launcher.exe") = True Then
                Shell(s3 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            Else : lb.Items.Add("Could not locate launcher, please do so manually")
            End If
        End If

        If btn64.Checked = True Then
            If My.Computer.FileSystem.FileExists(hels64 + "\game\bin\S3Launcher.exe") = True Then
                Shell(hels64 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa64 + "\game\bin\S3Launcher.exe") = True Then
                Shell(wa64 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s364 + "\game\bin\S3Launcher.exe") = True Then
                Shell(s364 + "\game\bin\S3Launcher.exe", vbMinimizedFocus)
            Else : lb.Items.Add("Could not locate launcher, please do so manually")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes the file behind each checked item in lbc, then removes those items from the list.
    ''' Items may be FileInfo objects or path strings, and the scanners in this form add strings.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Me.Cursor = Cursors.WaitCursor

        Dim item_checked As Object
        Dim ItemFinder As System.IO.FileInfo

        For Each item_checked In lbc.CheckedItems
            ' A FileInfo item is deleted directly, and a string is first wrapped in a FileInfo.
            ' Items of any other type are not deleted but are still removed from the list below.
            If item_checked.GetType() Is GetType(System.IO.FileInfo) Then
                DirectCast(item_checked, System.IO.FileInfo).Delete()
            ElseIf item_checked.GetType() Is GetType(String) Then
                ItemFinder = New System.IO.FileInfo(item_checked.ToString())

                ' FileInfo.Delete does nothing when the file is already gone. With On Error Resume
                ' Next active, any other failure, such as a locked file, is passed over as well.
                On Error Resume Next
                ItemFinder.Delete()

            End If
        Next item_checked

        ' Items are removed by always taking the first checked one until none remain, because
        ' removing inside a For Each over CheckedItems would change the collection being walked.
        ' With three checked items, the loop runs three times, each time removing CheckedItems(0).
        While lbc.CheckedItems.Count > 0
            lbc.Items.Remove(lbc.CheckedItems(0))
        End While

        MsgBox("Deleted selected files!")

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the same flagged-package tests as GenerateLog, but adds the paths to lbc as checkable
    ''' items for btnRemove_Click. lbc is not cleared first, so a second run adds the same paths
    ''' again, and the empty test at the end counts everything lbc holds.
    ''' </summary>
    Private Sub KnownBadPackagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownBadPackagesToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor

        '32 bit directories
        If btn32.Checked = True Then
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next
        End If

        If btn64.Checked = True Then

            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next

            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteChair.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "ModAuthor_GoodTasteTable.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "FenbeTia_LaCitraSofa.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetExtension(f) = ".disabled" Then lbc.Items.Add(f)
            Next
        End If


        ' With nothing in lbc, UiHelper.log is called and lb gets a single message. Otherwise
        ' UiHelper.delete is called with lbc holding the results.
        If lbc.Items.Count = 0 Then
            UiHelper.log()

            lb.Items.Clear()
            lb.Items.Add("No disabled or corrupted packages were detected.")

        Else
            UiHelper.delete()

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows only the patch-log section of the full report, on its own in lb.
    ''' </summary>
    Private Sub LatestPatchLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LatestPatchLogToolStripMenuItem.Click
        UiHelper.log()
        lb.Items.Clear()
        lb.Items.Add("====BEGIN PATCH LOG====")
        ' Unlike in GenerateLog, a read error here is caught. A message box reports it, and the
        ' count check below still runs.
        Try
            For Each f As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.Temp, FileIO.SearchOption.SearchAllSubDirectories, "rtpatch.log")
                sr = New System.IO.StreamReader(f)
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            Next
        Catch eX As Exception
            MsgBox("An error prevented the program from reading the patch log")
        End Try
        ' A count of 1 means only the header is in lb. That happens when no rtpatch.log was found,
        ' when every log found was empty, or when an error stopped the search before any line was
        ' read. For example, one empty log leaves 1 item, so this message is added.
        If lb.Items.Count = 1 Then lb.Items.Add("No patch log could be found within your Temporary files")
    End Sub

    ''' <summary>
    ''' Shows the same DeviceConfig.log section as the full report, but errors are caught and shown
    ''' in a message box instead of being passed over.
    ''' </summary>
    Private Sub ComputerSpecsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComputerSpecsToolStripMenuItem.Click
        UiHelper.log()
        lb.Items.Clear()
        lb.Items.Add("====BEGIN HARDWARE/SETTINGS SPECIFICATIONS====")
        Try
            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DeviceConfig.log") = True Then
                sr = New System.IO.StreamReader(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Electronic Arts\The Sims 3\DeviceConfig.log")
                While sr.Peek > -1
                    lb.Items.Add(sr.ReadLine())
                End While
                sr.Close()
            Else
                lb.Items.Add("The resource read to gather this information is not available")
                lb.Items.Add("on your system. This is nothing to worry about.")
            End If
        Catch eX As Exception
            MsgBox("An error prevented the program from accessing the system specifications")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the mods backup through backup in a fixed order: checkpriormods, createmodfolder, then
    ''' one call for each product's mods. lb is cleared and given its heading before UiHelper.log is
    ''' called.
    ''' </summary>
    Private Sub ModsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModsToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        lb.Items.Clear()
        lb.Items.Add("Backing up Sims 3 Mods")
        UiHelper.log()


        backup.checkpriormods()
        backup.createmodfolder()
        backup.modsbackup()
        backup.wa_mods_backup()
        backup.hels_mods_backup()
        lb.Items.Add("The task has completed")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Makes the same two userdata calls, in the same order, as the clean-patch handler.
    ''' </summary>
    Private Sub UserdataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserdataToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        lb.Items.Clear()
        lb.Items.Add("Backing up Sims 3 Userdata")
        UiHelper.log()
        backup.manage_old_userdata()
        backup.userdatabackup()
        lb.Items.Add("The task has completed")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The mods backup calls followed by the userdata calls in one run. A blank line separates the
    ''' two reports in lb.
    ''' </summary>
    Private Sub UserdataModsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserdataModsToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        lb.Items.Clear()
        lb.Items.Add("Backing up Sims 3 Mods")
        UiHelper.log()
        backup.checkpriormods()
        backup.createmodfolder()
        backup.modsbackup()
        backup.wa_mods_backup()
        backup.hels_mods_backup()
        lb.Items.Add("The task has completed")
        lb.Items.Add(" ")
        lb.Items.Add("Backing up Sims 3 Userdata")
        backup.manage_old_userdata()
        backup.userdatabackup()
        lb.Items.Add("The task has completed")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Replaces lb's contents with fixed descriptive text.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        UiHelper.log()
        lb.Items.Clear()
        lb.Items.Add(" ")
        lb.Items.Add("Sims 3 Repair Utilities is a small program written by FenbeTia at www.modhelp.example")
        lb.Items.Add("It can be used to fix a variety of game bugs and prevent crashes. The tool also has")
        lb.Items.Add("a powerful diagnostic tool which allows advanced users to easily find bugs, errors and")
        lb.Items.Add("broken files affecting the performance and functionality of The Sims 3.")
    End Sub

    ''' <summary>
    ''' Process.Start with a web address hands it to the shell, which opens the default browser. A
    ''' failure to start it is caught and reported in a message box.
    ''' </summary>
    Private Sub SupportForumToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportForumToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("http://forum.modhelp.example/index.php?board=58.0")
        Catch eX As Exception
            MsgBox("Sorry, we were unable to open your web browser")
        End Try
    End Sub

    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("http://forum.modhelp.example/index.php?topic=255.0")
        Catch eX As Exception
            MsgBox("Sorry, we could not open your web browser")
        End Try
    End Sub

    ''' <summary>
    ''' Show on the form's default instance opens it without blocking, so this form stays usable
    ''' while it is open.
    ''' </summary>
    Private Sub lnkUpdate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkUpdate.LinkClicked
        frmUpdate.Show()
    End Sub

    ''' <summary>
    ''' Matches six core-mod names, with aweconf.package not among them, and collects the paths into
    ''' lbc for btnRemove_Click. As with the flagged-package scan, lbc is not cleared first.
    ''' </summary>
    Private Sub CoreModConflictsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoreModConflictsToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        If btn32.Checked = True Then
            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s3, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)

            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)
            Next

        End If

        If btn64.Checked = True Then

            On Error Resume Next
            For Each f As String In My.Computer.FileSystem.GetFiles(s364, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(wa64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)
            Next
            For Each f As String In My.Computer.FileSystem.GetFiles(hels64, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If System.IO.Path.GetFileName(f) = "awesome.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "BlueScreenCASscreenjimTNW.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Tunable Core Engine.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "Sims2Style Jealousy_withRiskyCoreMod_100%Default.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_HEL_110_25_31.package" Then lbc.Items.Add(f)
                If System.IO.Path.GetFileName(f) = "CORE_UI_CASsliders_WA_18_23.package" Then lbc.Items.Add(f)
            Next
        End If

        ' The same branch as the flagged-package scan: with lbc empty, a two-line message goes
        ' into lb; otherwise UiHelper.delete is called.
        If lbc.Items.Count = 0 Then
            UiHelper.log()
            lb.Items.Clear()
            lb.Items.Add("Core mod scan complete...")
            lb.Items.Add("No core mod conflicts found.")

        Else
            UiHelper.delete()
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The restore itself is left to restore. This handler only calls UiHelper.log first, and the
    ''' userdata handler below does the same.
    ''' </summary>
    Private Sub ModsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModsToolStripMenuItem1.Click
        UiHelper.log()
        restore.restore_mods()
    End Sub

    Private Sub UserdataToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserdataToolStripMenuItem1.Click
        UiHelper.log()
        restore.restore_userdata()
    End Sub

    ''' <summary>
    ''' Undoes the rename made by SafeModeToolStripMenuItem_Click, then starts TS3.exe. All six
    ''' install folders are checked whatever bitness is chosen, so Mods_Disabled is renamed back
    ''' wherever it exists.
    ''' </summary>
    Private Sub LaunchTS3ToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchTS3ToolStripMenuItem.Click
        ' enable mods folder if present for any version of ts3
        If My.Computer.FileSystem.DirectoryExists(s3 + "\Mods_Disabled") = True Then
            On Error Resume Next
            ' RenameDirectory fails when a Mods folder already sits beside Mods_Disabled. The
            ' error is passed over and both folders stay as they are.
            My.Computer.FileSystem.RenameDirectory(s3 + "\Mods_Disabled", "Mods")
        End If
        If My.Computer.FileSystem.DirectoryExists(wa + "\Mods_Disabled") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(wa + "\Mods_Disabled", "Mods")
        End If
        If My.Computer.FileSystem.DirectoryExists(s364 + "\Mods_Disabled") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(s364 + "\Mods_Disabled", "Mods")
        End If
        If My.Computer.FileSystem.DirectoryExists(wa64 + "\Mods_Disabled") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(wa64 + "\Mods_Disabled", "Mods")
        End If
        If My.Computer.FileSystem.DirectoryExists(hels64 + "\Mods_Disabled") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(hels64 + "\Mods_Disabled", "Mods")
        End If
        If My.Computer.FileSystem.DirectoryExists(hels + "\Mods_Disabled") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(hels + "\Mods_Disabled", "Mods")
        End If
        ' TS3.exe is started from the first of hels, wa and s3 that has it. If none does, nothing
        ' starts and nothing is reported.
        If btn32.Checked = True Then

            If My.Computer.FileSystem.FileExists(hels + "\game\bin\TS3.exe") = True Then
                Shell(hels + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa + "\game\bin\TS3.exe") = True Then
                Shell(wa + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s3 + "\game\bin\TS3.exe") = True Then
                Shell(s3 + "\game\bin\TS3.exe", vbMinimizedFocus)

            End If
        End If

        If btn64.Checked = True Then

            If My.Computer.FileSystem.FileExists(hels64 + "\game\bin\TS3.exe") = True Then
                Shell(hels64 + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa64 + "\game\bin\TS3.exe") = True Then
                Shell(wa64 + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s364 + "\game\bin\TS3.exe") = True Then
                Shell(s364 + "\game\bin\TS3.exe", vbMinimizedFocus)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears caches and renames each Mods folder to Mods_Disabled so the game starts without them,
    ''' then starts TS3.exe directly rather than the launcher.
    ''' </summary>
    Private Sub SafeModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SafeModeToolStripMenuItem.Click
        UiHelper.log()
        ' lb is not cleared here, so these lines follow whatever it already held. patcher is
        ' checked before the cache cleaner runs so its report is appended too.
        lb.Items.Add("Attempting to run TS3 in 'Safe Mode'")
        patcher.Checked = True
        ClearCachesToolStripMenuItem.PerformClick()
        lb.Items.Add("Disabling all mods...")


        ' Renaming in place, unlike the clean-patch move, keeps the mods inside each install
        ' folder. The rename fails, and is passed over, if a Mods_Disabled folder is already
        ' there.
        If My.Computer.FileSystem.DirectoryExists(s3 + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(s3 + "\Mods", "Mods_Disabled")
        End If
        If My.Computer.FileSystem.DirectoryExists(wa + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(wa + "\Mods", "Mods_Disabled")

        End If
        If My.Computer.FileSystem.DirectoryExists(s364 + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(s364 + "\Mods", "Mods_Disabled")
        End If
        If My.Computer.FileSystem.DirectoryExists(wa64 + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(wa64 + "\Mods", "Mods_Disabled")
        End If
        If My.Computer.FileSystem.DirectoryExists(hels + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(hels + "\Mods", "Mods_Disabled")
        End If
        If My.Computer.FileSystem.DirectoryExists(hels64 + "\Mods") = True Then
            On Error Resume Next
            My.Computer.FileSystem.RenameDirectory(hels64 + "\Mods", "Mods_Disabled")
        End If
        ' The message box is modal, so the game is started only after the user dismisses it.
        MsgBox("Your Mod folders have been renamed to ""Mods_Disabled,"" Run The Sims 3 Normally from the S3RU menu to re-enable your mods. The Sims 3 will now run in safe mode.")
        If btn32.Checked = True Then

            If My.Computer.FileSystem.FileExists(hels + "\game\bin\TS3.exe") = True Then
                Shell(hels + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa + "\game\bin\TS3.exe") = True Then
                Shell(wa + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s3 + "\game\bin\TS3.exe") = True Then
                Shell(s3 + "\game\bin\TS3.exe", vbMinimizedFocus)

            End If
        End If

        If btn64.Checked = True Then

            If My.Computer.FileSystem.FileExists(hels64 + "\game\bin\TS3.exe") = True Then
                Shell(hels64 + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(wa64 + "\game\bin\TS3.exe") = True Then
                Shell(wa64 + "\game\bin\TS3.exe", vbMinimizedFocus)
            ElseIf My.Computer.FileSystem.FileExists(s364 + "\game\bin\TS3.exe") = True Then
                Shell(s364 + "\game\bin\TS3.exe", vbMinimizedFocus)
            End If
        End If


    End Sub
End Class
