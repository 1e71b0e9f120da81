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
    ' Started with the company alone (one argument), as "Caixa.exe 1": the start goes on and writes the defaults of estoque.ini.
    ' (A copy under another name, so that a till open elsewhere on the machine doesn't stop it as a second copy.)
    <Fact>
    Sub Caixa_com_um_argumento_inicia()
        PrepararDados()
        File.Copy(Pasta & "Caixa.exe", Pasta & "CaixaUm.exe", True)
        Using p = Process.Start(New ProcessStartInfo("mono", """" & Pasta & "CaixaUm.exe"" 1") With {.UseShellExecute = False, .WorkingDirectory = Pasta})
            Try
                Dim fim = Now.AddSeconds(60)
                While Now < fim AndAlso Not p.HasExited AndAlso Not File.ReadAllText(ArquivoIni).Contains("BaixarEstoque")
                    Threading.Thread.Sleep(500)
                End While
                Assert.Contains("BaixarEstoque", File.ReadAllText(ArquivoIni))
            Finally
                If Not p.HasExited Then p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Sub

    ' Numbers missing between NFC-e of the last days are reported: 102 before a note without motivo, 104 before an authorized one.
    <Fact>
    Sub Inicio_avisa_NFCe_puladas()
        PrepararDados()
        Dim d = Today.ToString("yyyy-MM-dd")
        Executar(Pasta & "Loja.mdb", "insert into fatura (número, natureza, emissão, motivo) values " &
                 $"('100','NFC-e','{d}','Autorizado o uso da NF-e'),('101','NFC-e','{d}','Autorizado o uso da NF-e'),('103','NFC-e','{d}',null),('105','NFC-e','{d}','Autorizado o uso da NF-e')")
        NovoCaixa().Close()
        Assert.Contains(Mensagens, Function(m) m.Contains("NFC-e 102 ") AndAlso m.Contains("NFC-e 104 "))
    End Sub

    ' The month's XML prompt keeps the monitor's CFe folder on drive C: (upper case) as it is in [SAT] PathCFe.
    <Fact>
    Sub Inicio_guarda_PathCFe_do_monitor_em_C()
        If Today.Month = 1 Then Return  ' the prompt compares the months of one year
        PrepararDados("[SAT]" & vbCrLf & "DataEnvioXML=01/01/" & Today.Year)
        File.WriteAllText(Pasta & "ACBrTeste.ini", "[SAT]" & vbCrLf & "PathCFe=C:\ACBrMonitor\CFe")
        Dim F = Global.Caixa.My.MyProject.Forms
        F.Caixa = Nothing
        F.Caixa.ArquivoIniACBR = Pasta & "ACBrTeste.ini"  ' the monitor's ini, as Verificar_ACBR leaves it (the stand-in roots its PathCFe)
        F.FrmAbertura.Show()
        F.Caixa.Show()
        F.Caixa.Close()
        Assert.Equal("C:\ACBrMonitor\CFe", Fu_le_Meuini("SAT", "PathCFe", 200))
    End Sub

    ' Empty movimento and PedidosSAT: their counters start at 1; the month's new log file takes a line.
    <Fact>
    Sub Inicio_com_tabelas_vazias_e_log_novo()
        PrepararDados("[caixa]" & vbCrLf & "AtualizarLancamentoMovimento=S" & vbCrLf & "AtualizarLancamentoSAT=S")
        Dim caixa = NovoCaixa()
        File.Delete(caixa.ArquivoLog)
        caixa.Close()
        caixa = NovoCaixa()
        log("linha", caixa.ArquivoLog)
        caixa.Close()
        Assert.Equal({1, 1}, {ContadorMovimento, contadorSAT})
        Assert.DoesNotContain(Mensagens, Function(m) m.StartsWith("Erro verificando"))
    End Sub
End Class
