Imports Xunit

Public Class ZenleTroTests
    <Fact>
    Public Sub DataNormalEInvertida()
        Assert.Equal("25/12/2024", ZenleTro.UString.DataNormal("20241225"))
        Assert.Equal("20241225", ZenleTro.UString.DataInvertida("25/12/2024"))
    End Sub
End Class
