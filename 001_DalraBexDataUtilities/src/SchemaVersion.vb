Namespace DalraBex.DataUtilities

''' <summary>
''' Holds no state, only the shared schema update version constant.
''' </summary>
Public Class SchemaVersion

    ' The current version of Client and Server schema updates.
    ' This should always be incremented when new updates to Client and/ or Server schema are introduced with an update build
    Public Const ClientSchemaUpdateVersion As Integer = 7000002

End Class

End Namespace
