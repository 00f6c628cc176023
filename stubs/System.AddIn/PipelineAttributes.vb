' Stands in for the pipeline attributes HostAdapterAttribute, AddInAdapterAttribute and
' AddInBaseAttribute of the .NET Framework's System.AddIn assembly.

Namespace System.AddIn.Pipeline

    ''' <summary>
    ''' Marks a class as a host-side adapter of the add-in pipeline.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class HostAdapterAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks a class as an add-in-side adapter of the add-in pipeline.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class AddInAdapterAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks a type as the add-in view that add-ins derive from.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface)>
    Public NotInheritable Class AddInBaseAttribute
        Inherits Attribute
    End Class

End Namespace
