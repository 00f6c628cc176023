Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of the client functions the host hands to an extension: showing an extension's form
''' over the host's main window, and refreshing the host's lists and synchronising.
''' </summary>
<AddInContract()>
Public Interface IClientFunctionsContract
    Inherits IContract

    Function ShowDialog(form As Object) As Object
    Sub ShowForm(form As Object)
    Sub RefreshAndSynchronize()
End Interface
