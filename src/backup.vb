''' <summary>
''' Backs up a game's Mods folders and the user's game data folder into a fixed backup root on drive
''' C, and logs each outcome to the list box on Form1. The setvariables routine reads install
''' directories from the registry into module-level strings, and most backup routines call it before
''' they build paths. A backup runs in two stages. First, checkpriormods and manage_old_userdata
''' delete the old archive and rename the last backup into its place, which keeps one earlier copy.
''' Then createmodfolder and manage_old_userdata create the targets, and the copy routines fill
''' them. The checked states of Form1.btn32 and Form1.btn64 choose between the plain and the
''' Wow6432Node registry paths.
''' </summary>
Module backup
    ''' <summary>
    ''' These fields hold install directories read from the registry, and names ending in 64 come
    ''' from the Wow6432Node view. When a value is missing the field stays Nothing, so a path like
    ''' s3 &amp; "\Mods" becomes "\Mods", which is the root of the current drive.
    ''' </summary>
    Dim s3 As String
    Dim wa As String
    Dim s364 As String
    Dim wa64 As String
    Dim hels As String
    Dim hels64 As String
    Public Sub setvariables()
        ' If a registry read throws, for example because access is denied or the value can't
        ' convert to String, that assignment is skipped and the next key is still read. GetValue
        ' gives the default of Nothing when the key or value is absent.
        On Error Resume Next
        ' On 64-bit Windows, keys written by 32-bit installers appear under Wow6432Node, so the 64
        ' variants read from there.
        s364 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Sims\The Sims 3", "Install Dir", Nothing)
        On Error Resume Next
        s3 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3", "Install Dir", Nothing)
        On Error Resume Next
        wa = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3 World Adventures", "Install Dir", Nothing)
        On Error Resume Next
        wa64 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Sims\The Sims 3 World Adventures", "Install Dir", Nothing)
        On Error Resume Next
        hels64 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Sims\The Sims 3 High-End Loft Stuff", "Install Dir", Nothing)
        On Error Resume Next
        hels = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Sims\The Sims 3 High-End Loft Stuff", "Install Dir", Nothing)
    End Sub

    Public Sub modsbackup()
        setvariables()
        ' The two checks are tested separately, so when both are set, both copies run into the
        ' same target.
        If Form1.btn32.Checked = True Then
            If My.Computer.FileSystem.DirectoryExists(s3 & "\Mods") = True Then
                Try
                ' With overwrite set to True, CopyDirectory creates the target if it is missing
                ' and merges into it, replacing files that have the same name.
                My.Computer.FileSystem.CopyDirectory(s3 & "\Mods", "C:\TheSims3.Backup\Mods_S3", True)
                Catch ex As Exception
                    Form1.lb.Items.Add("ERROR: Failed to backup S3 Mods")
                End Try
            Else
                Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
            End If
        End If
        If Form1.btn64.Checked = True Then
            If My.Computer.FileSystem.DirectoryExists(s364 & "\Mods") = True Then
                Try
                    My.Computer.FileSystem.CopyDirectory(s364 & "\Mods", "C:\TheSims3.Backup\Mods_S3", True)
                Catch ex As Exception
                    Form1.lb.Items.Add("ERROR: Failed to backup S3 Mods")
                End Try
            Else
                Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
            End If
        End If
    End Sub

    Public Sub checkpriormods()
        setvariables()
        ' The old archive must be removed before the rename below, because renaming to a name that
        ' already exists would fail.
        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\ModsArchive") = True Then
            Try
                My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not delete C:\TheSims3.Backup\ModsArchive")
            End Try
            ' This message is added after the Try block whether or not the delete succeeded.
            Form1.lb.Items.Add("Previous archive found - deleting!")

        End If

        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\ModsArchiveWA") = True Then
            Try
            My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\ModsArchiveWA", FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                    Form1.lb.Items.Add("ERROR: Could not delete C:\TheSims3.Backup\ModsArchiveWA")
            End Try
            Form1.lb.Items.Add("Previous archive found - deleting!")
        End If

        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_S3") = True Then
            Try
                ' RenameDirectory takes a bare new name rather than a path, so the folder stays
                ' under C:\TheSims3.Backup.
                My.Computer.FileSystem.RenameDirectory("C:\TheSims3.Backup\Mods_S3", "ModsArchive")
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not rename Mods_S3 to ModsArchive")
            End Try
            Form1.lb.Items.Add("Previous backup found, attempting to archive")
            Form1.lb.Items.Add("Success!")
        End If

        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_WA") = True Then
            Try
                My.Computer.FileSystem.RenameDirectory("C:\TheSims3.Backup\Mods_WA", "ModsArchiveWA")
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not rename Mods_WA to ModsArchiveWA")
            End Try
            Form1.lb.Items.Add("Previous backup found, attempting to archive")
            Form1.lb.Items.Add("Success!")
        End If
    End Sub

    ''' <summary>
    ''' This routine does not call setvariables, so wa holds whatever an earlier call stored.
    ''' Creating a folder that already exists does nothing, so it is safe to repeat.
    ''' </summary>
    Public Sub createmodfolder()
        My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup\Mods_S3")
        ' Mods_WA is created only when that install has a Mods folder, and Mods_S3 is always
        ' created.
        If My.Computer.FileSystem.DirectoryExists(wa & "\Mods") = True Then
            My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup\Mods_WA")
        End If
        Form1.lb.Items.Add("Creating backup container... done!")
    End Sub

    Public Sub wa_mods_backup()
        setvariables()
        ' The check on wa gates only the btn32 branch, while the btn64 branch below runs whether
        ' or not wa exists.
        If My.Computer.FileSystem.DirectoryExists(wa) = True Then
            If Form1.btn32.Checked = True Then
                If My.Computer.FileSystem.DirectoryExists(wa & "\Mods") = True Then
                    Try
                    My.Computer.FileSystem.CopyDirectory(wa & "\Mods", "C:\TheSims3.Backup\Mods_WA", True)
                    Catch ex As Exception
                        Form1.lb.Items.Add("ERROR: Failed to backup WA Mods")
                    End Try
                Else
                    Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
                End If
            End If
        Else
            Form1.lb.Items.Add("World Adventures Mod folder not found")
        End If
        If Form1.btn64.Checked = True Then
            '' WA for 64-bit OS - Probably a better way of doing this...
            If My.Computer.FileSystem.DirectoryExists(wa64 & "\Mods") = True Then
                Try
                    My.Computer.FileSystem.CopyDirectory(wa64 & "\Mods", "C:\TheSims3.Backup\Mods_WA", True)
                Catch ex As Exception
                        Form1.lb.Items.Add("ERROR: Failed to backup WA Mods")
                    End Try
            Else
                Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
            End If
        End If
    End Sub

    Public Sub manage_old_userdata()
        UiHelper.log()
        setvariables()
        ' This follows the same rotation as checkpriormods: delete UserDataArchive first, then
        ' rename UserData into its place.
        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\UserDataArchive") = True Then
            Try
                My.Computer.FileSystem.DeleteDirectory("C:\TheSims3.Backup\UserDataArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not delete C:\TheSims3.Backup\UserDataArchive")
            End Try
            Form1.lb.Items.Add("Previous archive found - deleting!")
        End If

        If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\UserData") = True Then
            Try
                My.Computer.FileSystem.RenameDirectory("C:\TheSims3.Backup\UserData", "UserDataArchive")
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not rename UserData to UserDataArchive")
            End Try
            Form1.lb.Items.Add("Previous backup found, attempting to archive")
            Form1.lb.Items.Add("Success!")
        End If

        ' These calls come after the rename, so the UserData folder they create is a fresh empty
        ' target for userdatabackup. The root is normally there already, in which case the call
        ' does nothing.
        My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup")
        Form1.lb.Items.Add("Creating backup container... done!")
        My.Computer.FileSystem.CreateDirectory("C:\TheSims3.Backup\UserData")
    End Sub

    Public Sub userdatabackup()
        ' The source is a fixed subfolder path under the user's Documents folder. On systems where
        ' that folder has a different name, the Else branch logs a notice instead of copying.
        If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Electronic Arts\The Sims 3") = True Then
            Try
                My.Computer.FileSystem.CopyDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Electronic Arts\The Sims 3", "C:\TheSims3.Backup\UserData", True)
            Catch ex As Exception
                Form1.lb.Items.Add("ERROR: Could not create backup of UserData. System.IO exception occured")
            End Try
            ' The log line is written after the copy attempt, so it appears even when the error
            ' message above was also added.
            Form1.lb.Items.Add("Userdata directory found. Commencing Backup")
        Else
            Form1.lb.Items.Add("Userdata directory not found. This is a language specific and error may be fixed in a new version. Please check back soon")
        End If
    End Sub

    ''' <summary>
    ''' This mirrors wa_mods_backup, using hels and hels64 and the target Mods_HELS. No routine in
    ''' this module deletes or archives Mods_HELS, so repeated runs merge into it with overwrite.
    ''' </summary>
    Public Sub hels_mods_backup()
        setvariables()
        If My.Computer.FileSystem.DirectoryExists(hels) = True Then
            If Form1.btn32.Checked = True Then
                If My.Computer.FileSystem.DirectoryExists(hels & "\Mods") = True Then
                    Try
                        My.Computer.FileSystem.CopyDirectory(hels & "\Mods", "C:\TheSims3.Backup\Mods_HELS", True)
                    Catch ex As Exception
                        Form1.lb.Items.Add("ERROR: Failed to backup HELS Mods")
                    End Try
                Else
                    Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
                End If
            End If
        Else
            Form1.lb.Items.Add("High-End Loft Stuff Mod folder not found")
        End If
        ' This runs independently of the hels existence check above, and only whether hels64 &
        ' "\Mods" exists gates the copy.
        If Form1.btn64.Checked = True Then
            ''HELS for 64-bit
            If My.Computer.FileSystem.DirectoryExists(hels64 & "\Mods") = True Then
                Try
                    My.Computer.FileSystem.CopyDirectory(hels64 & "\Mods", "C:\TheSims3.Backup\Mods_HELS", True)
                Catch ex As Exception
                    Form1.lb.Items.Add("ERROR: Failed to backup HELS Mods")
                End Try
            Else
                Form1.lb.Items.Add("You don't have a Mods folder or it isn't in the default directory")
            End If
        End If
    End Sub
End Module
