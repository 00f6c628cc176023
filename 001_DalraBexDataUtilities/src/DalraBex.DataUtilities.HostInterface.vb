' Receives the host interface through Initialize and keeps it in Properties.HostApplication for
' later use.
Namespace DalraBex.DataUtilities
Public Class HostInterface
    Implements Client.IDataUtilities

    Sub Initialize(ByRef host As Host.IDataUtilities) Implements Client.IDataUtilities.Initialize
        ' Register host interface
        Properties.HostApplication = host
    End Sub

End Class

End Namespace
