Imports System.Net
Imports System.Net.Sockets

Namespace DalraBex.DataUtilities
Public Module Utility

	''' <summary>
	''' A TCP port on this machine that no one listens on right now: the system picks it when a
	''' listener asks for port 0, and the listener is closed again at once.
	''' </summary>
	Public Function GetFreeTcpPort() As Integer
		Dim listener As New TcpListener(IPAddress.Loopback, 0)
		listener.Start()
		Try
			Return CType(listener.LocalEndpoint, IPEndPoint).Port
		Finally
			listener.Stop()
		End Try
	End Function

End Module
End Namespace
