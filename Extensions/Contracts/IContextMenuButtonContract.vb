Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of a context menu button: its caption.
''' </summary>
<AddInContract()>
Public Interface IContextMenuButtonContract
    Inherits IContract

    ReadOnly Property Caption As String
End Interface
