Public Class SmokeTests
    <Fact>
    Sub Infra()
        Assert.Equal(2, 1 + 1)
    End Sub
End Class
