Imports System.IO
Imports Xunit

''' <summary>
''' Runs the installer program as its users do (a separate process with its command line) against
''' Mono's file-backed registry. The "downloaded installer" is a small script that adds the registry value.
''' Mono keeps a process's registry view in memory, so every read and write here runs in a process of its own.
''' </summary>
Public Class InstallerTests

    Private Const KeyPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\14.0\Common\FilesPaths"
    Private Const ValueName As String = "mso.dll"

    Private Shared Function Run(fileName As String, arguments As String, Optional input As String = Nothing) As String
        Dim info As New ProcessStartInfo(fileName, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Using p As Process = Process.Start(info)
            If input IsNot Nothing Then p.StandardInput.WriteLine(input)
            p.StandardInput.Close()
            ' A message box (the error path) would wait for a click: end the process rather than hang the run.
            If Not p.WaitForExit(60000) Then p.Kill()
            Return p.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    Private Shared Function RunInstaller(argument As String) As String
        Return Run("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MicrosoftACEInstaller.exe") & """ " & argument)
    End Function

    ''' <summary>Runs one C# statement on the registry in a Mono process of its own.</summary>
    Private Shared Function Registry(statement As String) As String
        Return Run("csharp", "", "Microsoft.Win32.Registry." & statement & ";")
    End Function

    Private Shared Function SetValueStatement(value As String) As String
        Return "SetValue(@""" & KeyPath & """, """ & ValueName & """, """ & value & """)"
    End Function

    Private Shared Function GetValue() As String
        Return Run("csharp", "", "print(Microsoft.Win32.Registry.GetValue(@""" & KeyPath & """, """ & ValueName & """, ""(none)""));")
    End Function

    Private Shared Sub ClearValue()
        Registry("LocalMachine.DeleteSubKeyTree(@""" & KeyPath.Substring(KeyPath.IndexOf("\") + 1) & """, false)")
    End Sub

    Private Shared Function WriteInstallerScript() As String
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sh")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf '%s\n' 'Microsoft.Win32.Registry." & SetValueStatement("installed") & ";' | csharp" & vbLf)
        Run("chmod", "+x " & script)
        Return script
    End Function

    <Fact>
    Public Sub InstallRunsTheFileAndRemovesTheValueItAdded()
        ClearValue()
        Dim script As String = WriteInstallerScript()

        RunInstaller("file=" & script)

        Assert.Equal("(none)", GetValue())
        Assert.False(File.Exists(script))
    End Sub

    <Fact>
    Public Sub InstallRemovesTheValueItAddedToAKeyThatWasThereBefore()
        ClearValue()
        Registry("SetValue(@""" & KeyPath & """, ""other.dll"", ""kept"")")

        RunInstaller("file=" & WriteInstallerScript())

        Assert.Equal("(none)", GetValue())
        ClearValue()
    End Sub

    <Fact>
    Public Sub InstallKeepsAValueThatWasThereBefore()
        Registry(SetValueStatement("before"))

        RunInstaller("file=" & WriteInstallerScript())

        Assert.Equal("installed", GetValue())
        ClearValue()
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheValue()
        Registry(SetValueStatement("present"))

        RunInstaller("/deletekey")

        Assert.Equal("(none)", GetValue())
    End Sub

End Class
