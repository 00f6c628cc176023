' Runs a downloaded installer silently, then removes a registry value it may add. Main reads the
' arguments: "file=" sets downloadedFile and runs LaunchInstall, while "/deletekey" calls
' DeleteKey directly. Before installing, a 64-bit process notes whether the value was missing.
' Only then is a value found afterward removed, and the installer file is deleted last.
Imports System.IO
Imports System.Windows.Forms

Module Main

#Region " Declarations "

    Private downloadedFile As String

    Private Const x64KeyPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\14.0\Common\FilesPaths"
    Private Const x64Key As String = "mso.dll"

    Private x86OfficeDetected As Boolean = False

#End Region

#Region " Main "

    <STAThread>
    Public Sub Main()

        If My.Application.CommandLineArgs.Count() <> 0 Then
            For Each arg As String In My.Application.CommandLineArgs()
                If arg.StartsWith("file=") Then
                    ' Takes everything after the five characters of "file=", so "file=C:\a.exe"
                    ' gives "C:\a.exe"; each such argument runs its own install.
                    downloadedFile = arg.Substring(5, arg.Length() - 5)
                    LaunchInstall()
                End If
                If arg.StartsWith("/deletekey") Then
                    DeleteKey()
                End If
            Next
        Else
            MessageBox.Show("The downloaded file could not be located. Update has been canceled.", "DalraBex", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If

    End Sub

#End Region

#Region " Methods & Functions "

    Public ReadOnly Property Is64BitProcess As Boolean
        Get
            ' Pointers are 8 bytes in a 64-bit process and 4 in a 32-bit one.
            Return IntPtr.Size = 8
        End Get
    End Property

    Private Sub LaunchInstall()
        If Is64BitProcess AndAlso ReadValue() = Nothing Then
            ' x86 office is detected
            ' making sure we can delete the reg key later
            x86OfficeDetected = True
        End If

        Dim p As Process = System.Diagnostics.Process.Start(downloadedFile, "/quiet /passive")
        p.EnableRaisingEvents = True
        ' Blocks until the installer exits, so the registry check below sees what it wrote.
        p.WaitForExit()

        If x86OfficeDetected AndAlso ReadValue() <> Nothing Then
            DeleteKey()
        End If

        Try
            File.Delete(downloadedFile)
        Catch
        End Try
    End Sub

    Private Function ReadValue() As Object
        ' The key is opened afresh and closed for each read, so the value the install wrote is seen.
        Using key = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\14.0\Common\FilesPaths")
            Return key?.GetValue(x64Key)
        End Using
    End Function

    Private Sub DeleteKey()
        Try
            ' If the key is missing, the call on Nothing throws and shows the same message as a
            ' permission error.
            My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\14.0\Common\FilesPaths", True).DeleteValue(x64Key)
        Catch ex As Exception
            MessageBox.Show("Setup was not completed fully due to write permissions to the registry.", "DalraBex", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

End Module
