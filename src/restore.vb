''' <summary>
''' Restores backed-up Sims 3 mods and user data from fixed folders under C:\TheSims3.Backup.
''' setvariables_restore reads each game's install directory from the registry into the module
''' fields, and restore_mods calls it first, so those paths are fresh on every run. For each game,
''' restore_mods deletes any old ModsArchive, renames the current Mods folder to ModsArchive and
''' copies the backup in as the new Mods. btn32 and btn64 on Form1 choose the plain path, the
''' Wow6432Node path, or both. restore_userdata needs no registry data: it replaces the Documents
''' user data folder with its backup, and both routines report progress and errors as lines in
''' Form1.lb.
''' </summary>
Module restore
	''' <summary>
	''' Install directories filled by setvariables_restore; the names ending in 64 come from the
	''' Wow6432Node registry branch.
	''' </summary>
	Dim s3 As String
	Dim wa As String
	Dim s364 As String
	Dim wa64 As String
	Dim hels As String
	Dim hels64 As String

	Public Sub setvariables_restore()
		' Any failed registry read jumps to the next statement and leaves that field unchanged; a
		' missing key or value yields the Nothing default instead.
		On Error Resume Next
		' Wow6432Node is where 64-bit Windows keeps registry keys written by 32-bit installers, so
		' each game is looked up in both places.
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

	Public Sub restore_mods()

		' Must run before any path below is used, since every target folder is built from these
		' fields.
		setvariables_restore()

		' The wait cursor stays until the end of the routine; every file operation below catches
		' its own exception, so the cursor reset is reached.
		Form1.Cursor = Cursors.WaitCursor
		Form1.lb.Items.Clear()

		' Unlike the two expansion sections, this one only checks that the backup exists; a
		' missing install directory is caught later per branch and reported as FAILED.
		If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_S3") Then
			Form1.lb.Items.Add("Restoring Sims 3 Mods")

			' The 32-bit and 64-bit branches are tested independently, so with both checked the
			' same backup is restored into both install paths.
			If Form1.btn32.Checked = True Then
				'Backup S3 Mods---------------------------------------------------
				If My.Computer.FileSystem.DirectoryExists(s3 & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(s3 & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete S3 ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(s3) Then
					If My.Computer.FileSystem.DirectoryExists(s3 & "\Mods") Then
						Try
							' RenameDirectory takes only the new name, so ModsArchive is created
							' beside Mods in the same install folder.
							My.Computer.FileSystem.RenameDirectory(s3 & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename S3 Mods to ModsArchive")
						End Try
					End If
					Try
						' CopyDirectory copies the whole backup tree and creates the Mods folder
						' as it goes.
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_S3", s3 & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup S3 Mods")
					End Try
				Else
					' Reached when no install directory was found for this branch, for example
					' when its registry value was absent.
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If

			If Form1.btn64.Checked = True Then
				' Same delete, rename and copy sequence as the 32-bit branch, aimed at the
				' Wow6432Node path and using the same Mods_S3 backup.
				If My.Computer.FileSystem.DirectoryExists(s364 & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(s364 & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete S364 ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(s364) Then
					If My.Computer.FileSystem.DirectoryExists(s364 & "\Mods") Then
						Try
							My.Computer.FileSystem.RenameDirectory(s364 & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename S3 Mods to ModsArchive")
						End Try
					End If
					Try
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_S3", s364 & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup S3 Mods")
					End Try
				Else
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If
		End If

		'World Adventures-------------------------------------------
		If (My.Computer.FileSystem.DirectoryExists(wa) = True OrElse My.Computer.FileSystem.DirectoryExists(wa64)) AndAlso My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_WA") Then
			Form1.lb.Items.Add("Restoring Sims 3 World Adventures Mods")
			If Form1.btn32.Checked = True Then
				'Backup WA Mods-------------------------------------------------------
				If My.Computer.FileSystem.DirectoryExists(wa & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(wa & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete WA ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(wa) Then
					If My.Computer.FileSystem.DirectoryExists(wa & "\Mods") Then
						Try
							My.Computer.FileSystem.RenameDirectory(wa & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename WA Mods to ModsArchive")
						End Try
					End If
					Try
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_WA", wa & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup WA Mods")
					End Try
				Else
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If

			'World Adventures 64--------------------------------------------
			If Form1.btn64.Checked = True Then
				' Mirrors the 32-bit World Adventures branch on the wa64 path.
				If My.Computer.FileSystem.DirectoryExists(wa64 & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(wa64 & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete WA64 ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(wa64) Then
					If My.Computer.FileSystem.DirectoryExists(wa64 & "\Mods") Then
						Try
							My.Computer.FileSystem.RenameDirectory(wa64 & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename WA64 Mods to ModsArchive")
						End Try
					End If
					Try
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_WA", wa64 & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup WA Mods")
					End Try
				Else
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If
		End If

		'High-End Loft Stuff----------------------------------------
		If (My.Computer.FileSystem.DirectoryExists(hels) = True OrElse My.Computer.FileSystem.DirectoryExists(hels64)) AndAlso My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\Mods_HELS") Then
			Form1.lb.Items.Add("Restoring Sims 3 High-End Loft Stuff Mods")
			If Form1.btn32.Checked = True Then
				If My.Computer.FileSystem.DirectoryExists(hels & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(hels & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete HELS ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(hels) Then
					If My.Computer.FileSystem.DirectoryExists(hels & "\Mods") Then
						Try
							My.Computer.FileSystem.RenameDirectory(hels & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename HELS Mods to ModsArchive")
						End Try
					End If
					Try
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_HELS", hels & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup HELS Mods")
					End Try
				Else
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If

			'High-End Loft Stuff 64
			If Form1.btn64.Checked = True Then
				' Mirrors the 32-bit High-End Loft Stuff branch on the hels64 path.
				If My.Computer.FileSystem.DirectoryExists(hels64 & "\ModsArchive") Then
					Try
						My.Computer.FileSystem.DeleteDirectory(hels64 & "\ModsArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not delete HELS64 ModsArchive")
					End Try
				End If
				If My.Computer.FileSystem.DirectoryExists(hels64) Then
					If My.Computer.FileSystem.DirectoryExists(hels64 & "\Mods") Then
						Try
							My.Computer.FileSystem.RenameDirectory(hels64 & "\Mods", "ModsArchive")
						Catch ex As Exception
							Form1.lb.Items.Add("ERROR: Could not rename HELS64 Mods to ModsArchive")
						End Try
					End If
					Try
						My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\Mods_HELS", hels64 & "\Mods")
					Catch ex As Exception
						Form1.lb.Items.Add("ERROR: Could not backup HELS Mods")
					End Try
				Else
					Form1.lb.Items.Add("FAILED! An error prevented this task being completed")
				End If
			End If
		End If

		' These closing lines are added whatever happened above, including when no backup folder
		' existed and nothing was restored.
		Form1.lb.Items.Add("The task has completed")
		Form1.lb.Items.Add(" ")
		Form1.lb.Items.Add("Your previous Mods folder has been saved as 'ModsArchive'")
		Form1.lb.Items.Add("You can find it in Program Files\Electronic Arts if you need it")

		' Restores the cursor set at the start of the routine.
		Form1.Cursor = Cursors.Default
	End Sub


	''' <summary>
	''' Uses only the Documents path and the fixed backup folder, so it does not need
	''' setvariables_restore.
	''' </summary>
	Public Sub restore_userdata()
		Form1.lb.Items.Clear()
		Form1.lb.Items.Add("Restoring Sims 3 Userdata...")
		Form1.lb.Items.Add("Checking for backup:")

		If My.Computer.FileSystem.DirectoryExists("C:\TheSims3.Backup\UserData") Then
			Form1.lb.Items.Add("Existing backup found")

			' Deleting first means the copy writes into a fresh folder rather than merging with
			' the current user data.
			If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Electronic Arts\The Sims 3") Then
				'Delete current userdata folder
				Try
					My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Electronic Arts\The Sims 3", FileIO.DeleteDirectoryOption.DeleteAllContents)
					Form1.lb.Items.Add("Deleted previous userdata folder")
				Catch ex As Exception
					Form1.lb.Items.Add("FAILED: Could not delete previous userdata")
				End Try
			End If

			'Restore userdata folder
			Try
				' This runs even if the delete above failed, in which case the copy targets the
				' existing folder.
				My.Computer.FileSystem.CopyDirectory("C:\TheSims3.Backup\UserData", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Electronic Arts\The Sims 3")
				Form1.lb.Items.Add("Success! The restore completed successfully!")
			Catch ex As Exception
				Form1.lb.Items.Add("FAILED: Could not restore userdata")
			End Try
		Else
			' Nothing in Documents is touched when there is no backup.
			Form1.lb.Items.Add("No userdata backup could be found, restoring has failed!")
		End If
	End Sub

End Module
