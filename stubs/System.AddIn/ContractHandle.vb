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
            Catch
                ' A finalizer must not throw: the contract's domain may be gone or the contract
                ' disconnected, and a cross-domain call may fail in other ways under Mono.
            End Try
        End Sub

    End Class

End Namespace
