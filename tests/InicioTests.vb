Public Class InicioTests
    ' Starts Caixa as the program does (banner, then the main form) and checks what Caixa_Load loaded.
    <Fact>
    Sub Caixa_Load_carrega_empresa_banco_e_operacoes()
        PrepararDados()
        Dim caixa = NovoCaixa()
        Assert.Equal(1, CInt(CódigoDaEmpresa))
        Assert.EndsWith("Loja.mdb", BancoDeDados)
        Assert.Contains(BancoDeDados, ConnectionString)
        Assert.Equal(1, CodVenda)
        Assert.Equal("2", CStr(caixa.CodRetirada))
        Assert.Equal("3", CStr(caixa.CodNota))
        caixa.Close()
    End Sub
End Class
