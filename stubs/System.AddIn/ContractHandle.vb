' Stands in for System.AddIn.Pipeline.ContractHandle of the .NET Framework's System.AddIn assembly.

Imports System.AddIn.Contract

Namespace System.AddIn.Pipeline

    ''' <summary>
    ''' Holds a lifetime token on a contract for as long as the handle lives, and gives it back
    ''' when the handle is collected.
    ''' </summary>
    Public Class ContractHandle

        Private ReadOnly _contract As IContract
        Private ReadOnly _token As Integer

        Public Sub New(contract As IContract)
            _token = contract.AcquireLifetimeToken()
            _contract = contract
        End Sub

        Protected Overrides Sub Finalize()
            ' While the process or this domain shuts down, the contract goes too and no token
            ' needs giving back.
            If Environment.HasShutdownStarted OrElse AppDomain.CurrentDomain.IsFinalizingForUnload() Then Return
            Try
                _contract?.RevokeLifetimeToken(_token)
            Catch ex As AppDomainUnloadedException
                ' The contract's domain is gone, and its token with it.
            Catch ex As Runtime.Remoting.RemotingException
                ' Likewise for a contract already disconnected.
            End Try
        End Sub

    End Class

End Namespace
