Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of the client functions the host hands to an extension. The adapters only pass it
''' through, so it carries no members of its own.
''' </summary>
<AddInContract()>
Public Interface IClientFunctionsContract
    Inherits IContract
End Interface
