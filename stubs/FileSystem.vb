' STAND-IN for two members of Mono's Visual Basic run-time, compiled into the program (see
' README). Mono's My.Computer.FileSystem.DeleteFile(file, UIOption, RecycleOption) calls
' DeleteDirectory and throws for every file. Here My.Computer.FileSystem is the run-time's own
' FileIO.FileSystem, whose members (that DeleteFile included) work under Mono; SpecialDirectories
' is the run-time's own too. Mono folds no case where Windows does, so DeleteDirectory(directory,
' DeleteDirectoryOption) takes the folder of that name ignoring case ("C:\TheSims3.backup" is
' C:\TheSims3.Backup). On Windows this file is not needed.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As FileSystemStandIn
            Get
                Return New FileSystemStandIn()
            End Get
        End Property
    End Class

    Friend Class FileSystemStandIn
        Inherits Microsoft.VisualBasic.FileIO.FileSystem

        Public ReadOnly Property SpecialDirectories As Microsoft.VisualBasic.MyServices.SpecialDirectoriesProxy
            Get
                Return New Microsoft.VisualBasic.Devices.ServerComputer().FileSystem.SpecialDirectories
            End Get
        End Property

        Public Overloads Shared Sub DeleteDirectory(directory As String, onDirectoryNotEmpty As Microsoft.VisualBasic.FileIO.DeleteDirectoryOption)
            Dim path = IO.Path.GetFullPath(directory)
            Dim match = Array.Find(IO.Directory.GetDirectories(IO.Path.GetDirectoryName(path)), Function(folder) String.Equals(IO.Path.GetFileName(folder), IO.Path.GetFileName(path), StringComparison.OrdinalIgnoreCase))
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(If(match, directory), onDirectoryNotEmpty)
        End Sub
    End Class
End Namespace
