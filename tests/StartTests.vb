Imports System.IO
Imports Microsoft.Win32
Imports Mono.Data.Sqlite

Public Class StartTests
    Shared Sub New()
        ' Runs before any test touches Registry, so every registry write in these tests lands in a
        ' fresh temporary store.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewFolder())
    End Sub

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Builds macs_ff.mde as an SQLite file with one bbenutzer row per given path in column pfad,
    ''' then registers the folder as the install location.
    ''' </summary>
    Private Shared Function Install(ParamArray paths() As String) As String
        Dim folder = NewFolder()
        Using db As New SqliteConnection("Data Source=" & folder & "/macs_ff.mde")
            db.Open()
            Dim cmd As New SqliteCommand("CREATE TABLE bbenutzer (c0, c1, c2, c3, c4, c5, c6, c7, c8, c9, c10, c11, c12, c13, pfad)", db)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO bbenutzer (pfad) VALUES (@pfad)"
            cmd.Parameters.Add("@pfad", DbType.String)
            For Each p In paths
                cmd.Parameters(0).Value = p
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' CreateSubKey also opens an existing key, so each Install call overwrites the install
        ' value and later lookups follow the newest folder.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\macs").SetValue("install", folder)
        Return folder
    End Function

    <Fact>
    Public Sub MainStartsAccessWithTheFirstUsersDataPath()
        Dim folder = Install("D:\first.mdb", "D:\second.mdb")
        ' The script writes its arguments, each in brackets, to a temporary file and then renames
        ' it, so the poll below never reads a half-written result.
        File.WriteAllText(folder & "/access", "#!/bin/sh" & vbLf & "printf '[%s]' ""$@"" > ""$0.tmp"" && mv ""$0.tmp"" ""$0.txt""")
        Process.Start("chmod", "+x " & folder & "/access").WaitForExit()
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE").SetValue("", folder & "/access")
        Module1.Main()
        ' Main does not wait for the launched process, so this polls up to 100 times 50 ms, about
        ' five seconds.
        For i = 1 To 100
            If File.Exists(folder & "/access.txt") Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Assert.Equal("[" & folder & "\macs_ff.mde][/wrkgrp][" & folder & "\blech_box.mdw][/cmd][D:\first.mdb]", File.ReadAllText(folder & "/access.txt"))
    End Sub

    <Fact>
    Public Sub NullOrEmptyDataPathFallsBackToTheDefault()
        Install(New String() {Nothing})
        Assert.Equal("C:\macs\daten\macsdata.mdb", getmacsdata())
        Install("")
        ' The open-descriptor count is taken before the call, so the next check shows getmacsdata
        ' left no file open.
        Dim open = Directory.GetFiles("/proc/self/fd").Length
        Assert.Equal("C:\macs\daten\macsdata.mdb", getmacsdata())
        Assert.Equal(open, Directory.GetFiles("/proc/self/fd").Length)
    End Sub

    <Fact>
    Public Sub MissingValueIsNothingAndMissingKeyThrows()
        Install()
        Assert.Null(getregvalue("SOFTWARE\macs", "missing"))
        ' A missing value gives Nothing, but a missing key throws instead.
        Assert.Throws(Of NullReferenceException)(Function() getregvalue("SOFTWARE\missing", "install"))
    End Sub
End Class
