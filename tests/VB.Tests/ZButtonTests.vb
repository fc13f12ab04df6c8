Imports Xunit

Public Class ZButtonTests
    <Fact>
    Public Sub PlaceholderUntilVBTestsAreWritten()
    End Sub
End Class
