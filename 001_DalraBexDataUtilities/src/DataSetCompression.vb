Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary

Namespace DalraBex.DataUtilities
Public Module DataSetCompression
	Public Function CompressDataSet(ByVal ds As DataSet) As Byte()
		' Binary remoting format makes the DataSet serialize in binary rather than XML form, so
		' the bytes handed to DeflateStream are already compact.
		ds.RemotingFormat = SerializationFormat.Binary

		Dim bf As New BinaryFormatter

		Using m As New MemoryStream
			bf.Serialize(m, ds)

			Dim bytDs As Byte() = m.ToArray

			Using ms As New MemoryStream
				Using cm As New DeflateStream(ms, CompressionMode.Compress)
					cm.Write(bytDs, 0, bytDs.Length)
					cm.Flush()
					' Closing the DeflateStream writes its final compressed block into ms, so ms
					' must be read only after this; ToArray still works on the closed
					' MemoryStream.
					cm.Close()
					Return ms.ToArray()
				End Using
			End Using
		End Using
	End Function

	Public Function DecompressDataSet(ByVal bytDs As Byte()) As DataSet
		Dim ds As New DataSet

		Using ms As New MemoryStream(bytDs)
			Using cm As New DeflateStream(ms, CompressionMode.Decompress)
				Dim bf As New BinaryFormatter With {.Binder = New Framework.KnownTypesBinder}

				' The formatter reads straight from the inflating stream, reversing
				' CompressDataSet, with types resolved through KnownTypesBinder; a failure throws
				' out of this function.
				ds = DirectCast(bf.Deserialize(cm, Nothing), DataSet)
				cm.Close()
				ms.Close()
			End Using
		End Using

		Return ds
	End Function
End Module
End Namespace
