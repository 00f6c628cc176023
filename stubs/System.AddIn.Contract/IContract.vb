' Stands in for System.AddIn.Contract.IContract of the .NET Framework's System.AddIn.Contract assembly.

Namespace System.AddIn.Contract

    ''' <summary>
    ''' Base of every contract. A holder takes a lifetime token to keep the object alive and gives it
    ''' back when done.
    ''' </summary>
    Public Interface IContract
        Function AcquireLifetimeToken() As Integer
        Sub RevokeLifetimeToken(token As Integer)
    End Interface

End Namespace
