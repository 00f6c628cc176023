' Checks whether the ACE OLE DB provider is usable by writing the embedded empty workbook to a
' temp file and opening a connection to it. If that fails and prompting is allowed, it offers
' install dialogs and returns their outcome.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.OleDb

Namespace DalraBex.DataUtilities.Microsoft
Public Module ACE

    Public Function CheckIfExists(promptForInstall As Boolean) As Boolean
        Dim passed As Boolean
        Dim tempFile As String = My.Computer.FileSystem.GetTempFileName
        Dim fileBytes As Byte() = My.Resources.EmptyWorkbook
        My.Computer.FileSystem.WriteAllBytes(tempFile, fileBytes, False)
        Using connection As Data.OleDb.OleDbConnection = New Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & tempFile & """;Extended Properties=""Excel 12.0 Xml;HDR=Yes;""")
            Try
                ' Any exception on open counts as the provider being unavailable.
                connection.Open()
                connection.Close()
                passed = True
            Catch ex As Exception
                passed = False
            End Try
        End Using
        Try
            ' Errors from deleting the file are swallowed so they cannot change the result.
            System.IO.File.Delete(tempFile)
        Catch
        End Try
        If passed = False And promptForInstall = True Then
            Using form As frmMicrosoftACEPrompt = New frmMicrosoftACEPrompt
                ' If the first prompt is declined, the result stays False.
                If form.ShowDialog = DialogResult.Yes Then
                    Using installForm As frmMicrosoftACE = New frmMicrosoftACE
                        If installForm.ShowDialog = DialogResult.OK Then
                            ' Success here comes from the dialog returning OK, not from repeating
                            ' the connection test.
                            passed = True
                        Else
                            passed = False
                        End If
                    End Using
                End If
            End Using
        End If
        Return passed
    End Function
End Module
End Namespace
