Imports Xunit
Public Class InstallerTests
    <Fact>
    Public Sub Trivial()
        Assert.Equal(8, IntPtr.Size)
    End Sub
End Class
