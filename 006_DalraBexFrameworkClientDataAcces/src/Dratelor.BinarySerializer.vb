Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Global.Dratelor.BinarySerializer

    ''' <summary>
    ''' Turns serializable objects into BinaryFormatter bytes and back. The format matches the
    ''' reader in DataReaderExtensions.GetDeserializedBlobOrDefault, so a blob written here can be
    ''' read back there.
    ''' </summary>
    Public Module Serialization

        Private Function CreateFormatter() As BinaryFormatter
            Return New BinaryFormatter() With {.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple, .Binder = New DalraBex.Framework.KnownTypesBinder}
        End Function

        ''' <summary>
        ''' Nothing gives Nothing. An object that is not serializable throws.
        ''' </summary>
        Public Function Serialize(ByVal item As Object) As Byte()
            If item Is Nothing Then Return Nothing
            Using stream As New MemoryStream()
                CreateFormatter().Serialize(stream, item)
                Return stream.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Nothing or no bytes give Nothing.
        ''' </summary>
        Public Function Deserialize(ByVal data As Byte()) As Object
            If data Is Nothing OrElse data.Length = 0 Then Return Nothing
            Using stream As New MemoryStream(data)
                Return CreateFormatter().Deserialize(stream)
            End Using
        End Function

    End Module

End Namespace
