' STAND-IN for one member of Mono's Visual Basic run-time, compiled into the program (see
' README). Mono's My.Computer.FileSystem.DeleteFile(file, UIOption, RecycleOption) calls
' DeleteDirectory and throws for every file. Here My.Computer.FileSystem is the run-time's own
' FileIO.FileSystem, whose members (that DeleteFile included) work under Mono; SpecialDirectories
' is the run-time's own too. On Windows this file is not needed.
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
    End Class
End Namespace
