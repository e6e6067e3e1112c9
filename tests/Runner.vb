Imports System.Diagnostics
Imports System.IO
Imports System.Xml.Linq
Imports Xunit

' The tests share the base folder under /usr/share, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the built UpdateBaze.exe under mono as its users run it, with HKEY_LOCAL_MACHINE and
''' LocalApplicationData in a temp folder, and reads the databases back with the sqlite3 CLI.
''' </summary>
Public MustInherit Class Runner
    Implements IDisposable

    ' CommonApplicationData under Mono is /usr/share.
    Public Const Base As String = "/usr/share/Drabera d.o.o./DrabeRauriranje"

    Protected ReadOnly Temp As String = Directory.CreateTempSubdirectory("updatebaze").FullName

    Protected Sub New()
        If Directory.Exists(Base) Then Directory.Delete(Base, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Base) Then Directory.Delete(Base, True)
        Directory.Delete(Temp, True)
    End Sub

    Private Shared Function Exe() As String
        Dim dir As DirectoryInfo = New DirectoryInfo(AppContext.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "src", "UpdateBaze.vbproj"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "src", "bin", "Debug", "net48", "UpdateBaze.exe")
    End Function

    ''' <summary>Runs the program to its end and returns how many message boxes it showed; each is closed with OK.</summary>
    Protected Function Run(ParamArray args As String()) As Integer
        Dim psi As New ProcessStartInfo("mono") With {.UseShellExecute = False}
        psi.ArgumentList.Add(Exe())
        For Each a As String In args
            psi.ArgumentList.Add(a)
        Next
        psi.Environment("MONO_IOMAP") = "all"
        psi.Environment("MONO_REGISTRY_PATH") = Path.Combine(Temp, "registry")
        psi.Environment("XDG_DATA_HOME") = Path.Combine(Temp, "local")
        Dim boxes As Integer = 0
        Using p As Process = Process.Start(psi)
            Dim deadline As Date = Date.Now.AddMinutes(2)
            Do Until p.WaitForExit(300)
                If Date.Now > deadline Then p.Kill() : Throw New TimeoutException(String.Join(" ", args))
                If Tool("xdotool", "search", "--name", "UpdateBaze") <> "" Then
                    boxes += 1
                    Do
                        Tool("xdotool", "search", "--name", "UpdateBaze", "windowfocus", "key", "Return")
                    Loop Until p.WaitForExit(300) OrElse Date.Now > deadline OrElse Tool("xdotool", "search", "--name", "UpdateBaze") = ""
                End If
            Loop
            Assert.Equal(0, p.ExitCode)
        End Using
        Return boxes
    End Function

    Private Shared Function Tool(name As String, ParamArray args As String()) As String
        Return Tool(name, args, Nothing)
    End Function

    Private Shared Function Tool(name As String, args As String(), input As String) As String
        Dim psi As New ProcessStartInfo(name) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        For Each a As String In args
            psi.ArgumentList.Add(a)
        Next
        Using p As Process = Process.Start(psi)
            If input IsNot Nothing Then p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Runs SQL on a database with the sqlite3 CLI; rows come back one a line, columns split by |.</summary>
    Protected Shared Function Sql(db As String, text As String) As String
        Return Tool("sqlite3", {"-batch", db}, text)
    End Function

    ''' <summary>Makes a database from a SQL file under tests/Data.</summary>
    Protected Shared Function MakeDb(db As String, Optional fixture As String = "Baza.sql") As String
        Directory.CreateDirectory(Path.GetDirectoryName(db))
        Sql(db, File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Data", fixture)))
        Return db
    End Function

    ''' <summary>The values.xml of a key under HKEY_LOCAL_MACHINE in Mono's registry store.</summary>
    Private Function RegistryFile(key As String) As String
        Return Path.Combine(Temp, "registry", "LocalMachine", key.ToLowerInvariant().Replace("\", "/"), "values.xml")
    End Function

    Protected Sub SetRegistry(key As String, name As String, value As String)
        Directory.CreateDirectory(Path.GetDirectoryName(RegistryFile(key)))
        File.WriteAllText(RegistryFile(key), $"<values><value name=""{name}"" type=""string"">{value}</value></values>")
    End Sub

    Protected Function GetRegistry(key As String, name As String) As String
        Return XDocument.Load(RegistryFile(key)).Root.Elements("value").First(Function(v) v.@name = name).Value
    End Function

    Protected Shared Function Tables(db As String) As String
        Return Sql(db, "SELECT count(*) FROM sqlite_master WHERE type = 'table'")
    End Function

End Class
