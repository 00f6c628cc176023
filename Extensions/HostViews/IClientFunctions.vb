''' <summary>
''' The client functions the host hands to an extension: showing an extension's form over the
''' host's main window, and refreshing the host's lists and synchronising.
''' </summary>
Public Interface IClientFunctions

    Function ShowDialog(form As Object) As Object
    Sub ShowForm(form As Object)
    Sub RefreshAndSynchronize()
End Interface
