Namespace DalraBex.DataUtilities.Host

''' <summary>
''' What the host program hands to this library when it starts it. HostInterface keeps it in
''' Properties.HostApplication.
''' </summary>
Public Interface IDataUtilities
End Interface

End Namespace

Namespace DalraBex.DataUtilities.Client

''' <summary>
''' What this library offers its host: the host calls Initialize once with itself.
''' </summary>
Public Interface IDataUtilities
    Sub Initialize(ByRef host As Host.IDataUtilities)
End Interface

End Namespace
