''' <summary>
''' The client functions an extension receives from the host: showing the extension's form over
''' the host's main window, and refreshing the host's lists and synchronising.
''' </summary>
Public Interface IClientFunctions

    Function ShowDialog(form As Object) As Object
    Sub ShowForm(form As Object)
    Sub RefreshAndSynchronize()
End Interface
