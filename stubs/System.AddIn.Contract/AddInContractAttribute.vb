' Stands in for System.AddIn.Pipeline.AddInContractAttribute of the .NET Framework's System.AddIn.Contract assembly.

Namespace System.AddIn.Pipeline

    ''' <summary>
    ''' Marks an interface as a contract of the add-in pipeline.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Interface)>
    Public NotInheritable Class AddInContractAttribute
        Inherits Attribute
    End Class

End Namespace
