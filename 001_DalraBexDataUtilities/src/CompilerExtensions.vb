Imports System.Runtime.CompilerServices
Imports System.Web.Services.Protocols

Namespace DalraBex.DataUtilities.CompilerExtensions

Public Module SoapExceptionExtension

	''' <summary>
	''' The server's own message inside a SOAP fault. A fault string reads like "Server was unable
	''' to process request. ---> The message", perhaps followed by lines of stack trace; this
	''' returns the first line after the last "--->", or the first line of the whole message
	''' when there is no marker.
	''' </summary>
	<Extension()>
	Public Function GetInnerMessage(ex As SoapException) As String
		Dim message As String = If(ex.Message, String.Empty)
		Dim marker As Integer = message.LastIndexOf("--->", StringComparison.Ordinal)
		If marker >= 0 Then message = message.Substring(marker + 4)
		Dim lineEnd As Integer = message.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
		If lineEnd >= 0 Then message = message.Substring(0, lineEnd)
		Return message.Trim()
	End Function

End Module

End Namespace
