' Stands in for System.AddIn.Pipeline.ContractBase of the .NET Framework's System.AddIn assembly.

Imports System.AddIn.Contract
Imports System.Runtime.Remoting.Lifetime

Namespace System.AddIn.Pipeline

    ''' <summary>
    ''' Base of a contract object. It hands out lifetime tokens, and while any token is held it
    ''' renews its own remoting lease, so a holder in another domain keeps it alive.
    ''' </summary>
    Public Class ContractBase
        Inherits MarshalByRefObject
        Implements IContract, ISponsor

        Private ReadOnly _tokens As New List(Of Integer)
        Private ReadOnly _random As New Random()

        Public Function AcquireLifetimeToken() As Integer Implements IContract.AcquireLifetimeToken
            SyncLock _tokens
                Dim token As Integer
                Do
                    token = _random.Next()
                Loop While _tokens.Contains(token)
                _tokens.Add(token)
                Return token
            End SyncLock
        End Function

        ''' <summary>
        ''' A token that this contract did not hand out, or that was given back already, is refused.
        ''' </summary>
        Public Sub RevokeLifetimeToken(token As Integer) Implements IContract.RevokeLifetimeToken
            SyncLock _tokens
                If Not _tokens.Remove(token) Then Throw New InvalidOperationException("The lifetime token was not acquired on this contract.")
            End SyncLock
        End Sub

        Public Overrides Function InitializeLifetimeService() As Object
            Dim lease As ILease = CType(MyBase.InitializeLifetimeService(), ILease)
            lease.Register(Me)
            Return lease
        End Function

        ''' <summary>
        ''' Asked by the lease when it runs out: renewed while tokens are held, otherwise let go.
        ''' </summary>
        Public Function Renewal(lease As ILease) As TimeSpan Implements ISponsor.Renewal
            SyncLock _tokens
                Return If(_tokens.Count > 0, lease.InitialLeaseTime, TimeSpan.Zero)
            End SyncLock
        End Function

    End Class

End Namespace
