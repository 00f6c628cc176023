Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of a ribbon button: its caption.
''' </summary>
<AddInContract()>
Public Interface IRibbonButtonContract
    Inherits IContract

    ReadOnly Property Caption As String
End Interface
