<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of every test. Mono reads HOME, TMPDIR and MONO_REGISTRY_PATH once a process, so each
''' test body runs in a process of its own: in the run that xunit starts, Isolated() calls the
''' runner again for that one test, with a fresh temporary HOME, Temp, registry and working folder
''' holding a stand-in install (stubs/install-game) and drive C (stubs/drive-c), and checks that
''' it passed. In that process Isolated() returns True and the body drives Form1's default
''' instance as the program does.
''' </summary>
Public MustInherit Class WindowTest
    Protected Shared ReadOnly Root As String = Environment.GetEnvironmentVariable("S3RU_TEST_ROOT")
    Protected Shared ReadOnly Products As String() = {"The Sims 3", "The Sims 3 World Adventures", "The Sims 3 High-End Loft Stuff"}

    Protected Function Isolated(<Runtime.CompilerServices.CallerMemberName> Optional test As String = Nothing) As Boolean
        If Root IsNot Nothing Then
            ' The runner sets the current folder to the test assembly's; drive C lives in the working folder.
            Environment.CurrentDirectory = Path.Combine(Root, "work")
            Return True
        End If
        Dim folder = Path.Combine(Path.GetTempPath(), "s3ru-" & Path.GetRandomFileName())
        Dim assembly = New Uri(GetType(WindowTest).Assembly.CodeBase).LocalPath
        Dim stubs = Path.GetDirectoryName(assembly)
        Do Until Directory.Exists(Path.Combine(stubs, "stubs"))
            stubs = Path.GetDirectoryName(stubs)
        Loop
        stubs = Path.Combine(stubs, "stubs")
        Dim child As New ProcessStartInfo("mono") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        child.Arguments = String.Format("""{0}"" ""{1}"" -nologo -noshadow -method ""{2}.{3}""",
            Environment.GetCommandLineArgs()(0), assembly, Me.GetType().FullName, test)
        child.EnvironmentVariables("S3RU_TEST_ROOT") = folder
        child.EnvironmentVariables("HOME") = Path.Combine(folder, "home")
        child.EnvironmentVariables("TMPDIR") = Path.Combine(folder, "tmp")
        child.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(folder, "registry")
        For Each part In {"home", "tmp", "work"}
            Directory.CreateDirectory(Path.Combine(folder, part))
        Next
        Dim install As New ProcessStartInfo(Path.Combine(stubs, "install-game"), """" & Path.Combine(folder, "game") & """") With {.UseShellExecute = False}
        install.EnvironmentVariables("MONO_REGISTRY_PATH") = child.EnvironmentVariables("MONO_REGISTRY_PATH")
        Process.Start(install).WaitForExit()
        Process.Start(New ProcessStartInfo(Path.Combine(stubs, "drive-c")) With {.UseShellExecute = False, .WorkingDirectory = Path.Combine(folder, "work")}).WaitForExit()
        Using run = Process.Start(child)
            Dim output = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Process.Start("rm", "-rf """ & folder & """").WaitForExit()
            Assert.True(output.Contains("Total: 1, Errors: 0, Failed: 0"), output)
        End Using
        Return False
    End Function

    Protected ReadOnly Property Main As Sims_3_Repair_Utility.Form1
        Get
            Return Sims_3_Repair_Utility.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>The lines that the visible list shows.</summary>
    Protected ReadOnly Property Lines As List(Of String)
        Get
            Return Main.lb.Items.Cast(Of Object).Select(Function(item) item.ToString()).ToList()
        End Get
    End Property

    Protected ReadOnly Property Documents As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Electronic Arts", "The Sims 3")
        End Get
    End Property

    ''' <summary>A stand-in install: "The Sims 3", "The Sims 3 World Adventures" or "The Sims 3 High-End Loft Stuff".</summary>
    Protected Function Install(product As String) As String
        Return Path.Combine(Root, "game", product)
    End Function

    Protected Function ModsOf(product As String) As String
        Return Path.Combine(Install(product), "Mods")
    End Function

    ''' <summary>Drive C's folder under Mono: ./C:/TheSims3.Backup/... of the working folder.</summary>
    Protected Function Backup(folder As String) As String
        Return Path.Combine(Environment.CurrentDirectory, "C:", "TheSims3.Backup", folder)
    End Function

    Protected Shared Function Touch(file As String, ParamArray lines As String()) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>Opens the window, as the program's start does.</summary>
    Protected Function Open() As List(Of String)
        Return Answering(AddressOf Main.Show)
    End Function

    ''' <summary>Moves the stand-in installs' values under Wow6432Node and opens the window with btn64 checked, as on 64-bit Windows.</summary>
    Protected Sub OpenAs64Bit()
        For Each product In Products
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Sims\" & product, "Install Dir", Install(product))
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Sims\" & product)
        Next
        Open()
        Main.btn64.Checked = True
    End Sub

    ''' <summary>Runs the action, closes each message box it opens and returns their texts.</summary>
    Protected Function Answering(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim field = GetType(MessageBox).GetNestedType("MessageBoxForm", Reflection.BindingFlags.NonPublic).GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox)).ToList()
                                            texts.Add(CStr(field.GetValue(box)))
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Starts a process of that name (a copy of /bin/sleep) that runs while the test does.</summary>
    Protected Function Running(name As String) As Process
        Dim program = Path.Combine(Root, "bin", name)
        Directory.CreateDirectory(Path.GetDirectoryName(program))
        IO.File.Copy("/bin/sleep", program)
        Dim started = Process.Start(program, "60")
        Do Until Process.GetProcessesByName(name).Length > 0
            Threading.Thread.Sleep(50)
        Loop
        Return started
    End Function

    ''' <summary>The lines under a "====BEGIN ...====" header, up to the next one.</summary>
    Protected Function Section(header As String) As List(Of String)
        Return Lines.SkipWhile(Function(line) line <> "====BEGIN " & header & "====").Skip(1).TakeWhile(Function(line) Not line.StartsWith("====")).ToList()
    End Function

    ''' <summary>The path of a stand-in game program, as it records being started.</summary>
    Protected Function Program(product As String, name As String) As String
        Return Path.Combine(Install(product), "game", "bin", name)
    End Function

    ''' <summary>The stand-in game programs started so far, each as the path it was started from.</summary>
    Protected Function Started(count As Integer) As List(Of String)
        Dim log = Path.Combine(Root, "game", "started.log")
        Dim waited = Stopwatch.StartNew()
        Do Until waited.ElapsedMilliseconds > 5000 OrElse (IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length >= count)
            Threading.Thread.Sleep(50)
        Loop
        Return If(IO.File.Exists(log), IO.File.ReadAllLines(log).ToList(), New List(Of String))
    End Function
End Class
