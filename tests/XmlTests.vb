Imports System.Text
Imports System.Windows.Forms

' Issue 12: the month's XMLs for the accountant (GerenciarXML, GerenciarXML_SAT) and the start-up checks of Caixa_Load.
Public Class XmlTests
    ''' <summary>
    ''' Test folder without its trailing slash, so Path.Combine and the "/"-joined paths below do
    ''' not double it.
    ''' </summary>
    Private ReadOnly D As String = Pasta.TrimEnd("/"c)
    ''' <summary>
    ''' The 10th of last month. In January, Month − 1 is 0, and DateSerial rolls this over to
    ''' December 10 of the previous year.
    ''' </summary>
    Private ReadOnly Mes As Date = DateSerial(Year(Today), Month(Today) - 1, 10)
    Private ReadOnly MesPasta As String = Mes.ToString("MM-yyyy")
    Private ReadOnly F As Global.Caixa.My.MyProject.MyForms = Global.Caixa.My.MyProject.Forms

    Private Function Chave(n As Integer) As String
        ' A 44-character access key, with n padded to 9 digits and then to 8 digits at fixed
        ' places. For example, 101 gives "…000000101" & "1" & "00000101" & "0".
        Return "3526111122233300018165001" & n.ToString("000000000") & "1" & n.ToString("00000000") & "0"
    End Function

    ' NFC-e número n of last month with its XML (cStat given, or none when Nothing) in the monitor's answer folder.
    Private Sub Nota(n As Integer, cStat As String)
        ' Number n is padded to 8 digits, issued n Mod 10 days after Mes, and totals n. So 102 is
        ' "00000102" on Mes + 2 days, and 101 + 102 give the 203,00 checked later.
        Executar(D & "/Loja.mdb", "insert into fatura (número,natureza,emissão,cliente,flag,chave,motivo,status,totalnota,totalprodutos,desconto) values ('" &
                 n.ToString("00000000") & "','NFC-e','" & Mes.AddDays(n Mod 10).ToString("yyyy-MM-dd") & "',1,'N','" & Chave(n) & "','Autorizado o uso da NF-e','100'," & n & "," & n & ",0)")
        Dim aut = Path.Combine(D, "RespostasDanfe", "Autorizadas")
        Directory.CreateDirectory(aut)
        If cStat IsNot Nothing Then File.WriteAllText(Path.Combine(aut, Chave(n) & "-nfe.xml"),
            "<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe""><protNFe><infProt><cStat>" & cStat & "</cStat><xMotivo>" & If(cStat = "100", "Autorizado o uso da NF-e", "Rejeição") & "</xMotivo></infProt></protNFe></nfeProc>")
    End Sub

    Private Sub Preparar(ini As String)
        ' Removes the output and answer folders of earlier tests, so folder and zip checks see
        ' only this test's files.
        For Each x In {"NFC-e", "Nfe", "SAT", "RespostasDanfe", "emails"}
            If Directory.Exists(Path.Combine(D, x)) Then Directory.Delete(Path.Combine(D, x), True)
        Next
        PrepararDados("[caixa]" & vbCrLf & "PathAcBrNfeMonitor=" & D & vbCrLf & ini)
        Executar(D & "/Loja.mdb", "insert into clientes (codigocliente,razaosocial) values (1,'CONSUMIDOR FINAL')")
        File.Copy(Path.Combine(D, "compactarpasta.exe"), Path.Combine(D, "compactarpasta.ex"), True)
    End Sub

    ' Starts Caixa as the program does (the month question answered Yes once when asked to); the manager it opens
    ' is closed once shown.
    Private Sub IniciarCaixa(Optional gerenciador As Form = Nothing, Optional sim As Boolean = False)
        ' Close is posted with BeginInvoke rather than called inside Shown, so the form finishes
        ' showing before it closes and the start-up that opened it can return.
        If gerenciador IsNot Nothing Then AddHandler gerenciador.Shown, Sub() gerenciador.BeginInvoke(New Action(AddressOf gerenciador.Close))
        If sim Then Respostas("Deseja enviar os XMLS") = DialogResult.Yes
        NovoCaixa().Close()
    End Sub

    ' Waits (20 s at most) until compactarpasta's zip names the file.
    Private Function Esperar(arquivo As String, nome As String) As Boolean
        ' 100 tries × 200 ms is the 20 s limit. Code page 28591 maps every byte to one character,
        ' so the zip's binary content can be searched for the stored file name.
        For i = 1 To 100
            Try
                ' The zip may still be open in the compressing process. An IOException then only
                ' means another try.
                If File.Exists(arquivo) AndAlso File.ReadAllText(arquivo, Encoding.GetEncoding(28591)).Contains(nome) Then Return True
            Catch ex As IOException
            End Try
            Threading.Thread.Sleep(200)
        Next
        Return False
    End Function

    Private Function Xml(g As GerenciarXML) As String()
        ' Skips the grid's placeholder row for new entries.
        Return g.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("XML").Value.ToString).ToArray
    End Function

    Private Function Rodar(prog As String, args As String) As Process
        ' UseShellExecute must be False for standard output to be redirected. The working folder
        ' is the test folder.
        Return Process.Start(New ProcessStartInfo(prog, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = D})
    End Function

    <Fact>
    Sub GerenciarXML_pela_pergunta_do_mes_copia_lista_em_pdf_e_compacta()
        Preparar("NFCe=S")
        Executar(D & "/Empresa.mdb", "update empresa set Empresa = 'LOJA TESTE'")
        Nota(101, "100")
        Nota(102, "100")
        Rodar("mono", """" & D & "/ACBrMonitor.exe""").WaitForExit()
        ' Setting the My.Forms entry to Nothing drops the old default instance, so the next read
        ' creates a fresh manager for this test.
        F.GerenciarXML = Nothing
        Dim g = F.GerenciarXML
        Try
            IniciarCaixa(g, True)
        Finally
            ' The command file is written in Finally, so it is written even if start-up throws.
            File.WriteAllText(Path.Combine(D, "ENT.txt"), "NFE.EncerrarMonitor")
        End Try
        Assert.Equal({"OK", "OK"}, Xml(g))
        Dim pasta = Path.Combine(D, "NFC-e", "XML", MesPasta)
        Assert.True(File.Exists(Path.Combine(pasta, Chave(101) & "-nfe.xml")))
        Assert.True(Esperar(pasta & ".zip", Chave(102) & "-nfe.xml"))
        ' -layout keeps the PDF's columns apart with spaces, which the regex below relies on. The
        ' list sits in NFC-e/XML, beside the month folder.
        Dim texto = Rodar("pdftotext", "-layout """ & pasta & "/../ListaFatura-" & MesPasta & ".pdf"" -").StandardOutput.ReadToEnd
        Assert.Contains("LOJA TESTE", texto)
        ' Note 102 was issued on Mes + 2 days (102 Mod 10), to client 1.
        Assert.Matches("00000102 +" & Mes.AddDays(2).ToString("dd/MM/yyyy") & " +CONSUMIDOR FINAL", texto)
        Assert.Contains("203,00", texto)
    End Sub

    <Fact>
    Sub GerenciarXML_SAT_pela_pergunta_do_mes_confere_e_compacta()
        Preparar("")
        Dim sat = Path.Combine(D, "SAT", "Autorizadas", MesPasta)
        Directory.CreateDirectory(sat)
        File.WriteAllText(Path.Combine(sat, "AD" & Chave(7) & ".xml"), "<CFe><infCFe Id=""CFe" & Chave(7) & """><ide><dEmi>" & Mes.ToString("yyyyMMdd") & "</dEmi></ide><total><vCFe>12.50</vCFe></total></infCFe></CFe>")
        F.GerenciarXML_SAT = Nothing
        Dim g = F.GerenciarXML_SAT
        IniciarCaixa(g, True)
        Dim r = g.DataGridView1.Rows(0)
        Assert.Equal({"CFe" & Chave(7), "12.50", "OK"}, {r.Cells("Chave").Value, r.Cells("Valor").Value, r.Cells("XML").Value})
        Assert.True(Esperar(sat & ".zip", "AD" & Chave(7) & ".xml"))
        Assert.Equal("SAT", Fu_le_Meuini("EnvioXML", "ModoEnvio", 10))
    End Sub

    <Fact>
    Sub Caixa_Load_numero_pulado_avisa_por_email_e_cancelar_grava_a_data()
        Preparar("")
        Executar(D & "/Loja.mdb", "insert into fatura (número,natureza,emissão,motivo) values ('00000201','NFC-e','" & Today.AddDays(-2).ToString("yyyy-MM-dd") & "','Autorizado o uso da NF-e'), " &
                 "('00000203','NFC-e','" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "','Rejeição: Duplicidade de NF-e')")
        Dim smtp = Rodar("mono", """" & D & "/smtp.exe"" """ & D & "/emails""")
        Try
            ' Reads the server's output until it reports that it is listening, so Caixa does not
            ' try to send before the server is up.
            While Not smtp.StandardOutput.ReadLine.StartsWith("SMTP em")
            End While
            IniciarCaixa()
        Finally
            smtp.Kill()
        End Try
        Assert.Contains(Mensagens, Function(m) m.Contains("NFC-e 202 não autorizada: Rejeição: Duplicidade de NF-e"))
        Assert.Contains("E-mail Enviado Com Sucesso", Mensagens)
        Dim eml = File.ReadAllText(Directory.GetFiles(Path.Combine(D, "emails")).Single)
        Assert.Contains("X-Envelope-To: <suporte@fornecedor.example>", eml)
        Assert.Contains("Subject: LOJA - NFC-e com erro", eml)
        ' The body starts after the first blank line. It is decoded from base64 as UTF-8; the
        ' leading line breaks are whitespace, which base64 decoding ignores.
        Assert.Contains("NFC-e 202 não autorizada", Encoding.UTF8.GetString(Convert.FromBase64String(eml.Substring(eml.IndexOf(vbCrLf & vbCrLf)))))
        ' No answer is set for the month question here, and the date stored is today's.
        Assert.Equal(Today.ToShortDateString, Fu_le_Meuini("SAT", "DataEnvioXML", 20).Trim)
    End Sub

    ' Opens a manager with the globals that Caixa_Load leaves, without the start-up around it.
    Private Function Abrir(Of T As {Form, New})() As T
        ' Sets the globals the managers read, as Caixa_Load would leave them, pointing at the test
        ' databases and folders.
        CódigoDaEmpresa = "1"
        ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & D & "/Loja.mdb"
        PathAcBrNfeMonitor = D
        PastaSistema = Pasta
        Dim g As New T
        g.Show()
        Return g
    End Function

    <Fact>
    Sub GerenciarXML_xml_faltando_para_antes_do_pdf_nao_autorizado_fica_fora_e_NOTFIS_copia_selecionada()
        Preparar("")
        Nota(101, "100")
        ' 102 gets a cStat other than 100, and 103 gets no XML file at all.
        Nota(102, "110")
        Nota(103, Nothing)
        Dim g = Abrir(Of GerenciarXML)()
        Assert.Equal({"Não Encontrado", "XML não autorizado", "OK"}, Xml(g))
        Assert.Contains(Mensagens, Function(m) m.Contains("1 XMLs não foram encontrados"))
        Dim pdf = Path.Combine(D, "NFC-e", "XML", "ListaFatura-" & MesPasta & ".pdf")
        Assert.False(File.Exists(pdf))
        ' The XML turns up: checking again writes the list; the unauthorised one still stays out of the month folder.
        File.Copy(Path.Combine(D, "RespostasDanfe", "Autorizadas", Chave(101) & "-nfe.xml"), Path.Combine(D, "RespostasDanfe", "Autorizadas", Chave(103) & "-nfe.xml"))
        ' Button.PerformClick raises nothing on a hidden button, so Clicar is used.
        Clicar(g, "Button2")  ' GerenciarXML keeps Button2 and Button5 hidden
        Assert.Equal({"OK", "XML não autorizado", "OK"}, Xml(g))
        Assert.True(File.Exists(pdf))
        Dim mesXml = Path.Combine(D, "NFC-e", "XML", MesPasta)
        Assert.False(File.Exists(Path.Combine(mesXml, Chave(102) & "-nfe.xml")))
        Assert.True(Esperar(mesXml & ".zip", Chave(103) & "-nfe.xml"))
        ' NOTFIS copies only the selected note.
        g.DataGridView1.ClearSelection()
        ' Row 2 is note 103, whose XML is a copy of 101's. That file, named by 101's key, is the
        ' one expected in the NOTFIS folder.
        g.DataGridView1.Rows(2).Selected = True
        Clicar(g, "Button5")
        Assert.Equal({Chave(101) & "-nfe.xml"}, Directory.GetFiles(Path.Combine(D, "Nfe", "XML", MesPasta)).Select(Function(x) Path.GetFileName(x)))
        Assert.Contains("Operação concluída.", Mensagens)
        g.Close()
    End Sub

    <Fact>
    Sub GerenciarXML_SAT_sem_pasta_ou_com_xml_invalido_nao_compacta()
        Preparar("")
        Dim g = Abrir(Of GerenciarXML_SAT)()
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Nenhum XML do SAT em"))
        Dim sat = Path.Combine(D, "SAT", "Autorizadas", MesPasta)
        Directory.CreateDirectory(sat)
        File.WriteAllText(Path.Combine(sat, "AD1.xml"), "<CFe><infCFe/></CFe>")
        g.Button3.PerformClick()
        g.Button2.PerformClick()
        Assert.Equal("XML inválido", g.DataGridView1.Rows(0).Cells("XML").Value)
        Assert.Contains(Mensagens, Function(m) m.Contains("1 XMLs do SAT inválidos"))
        ' Unlike a successful SAT run, ModoEnvio stays empty when a XML is invalid.
        Assert.Equal("", Fu_le_Meuini("EnvioXML", "ModoEnvio", 10).Trim)
        g.Close()
    End Sub

    ' Issue 24: a cancelled note takes its cancellation event along, its XML already in the month folder (101) or
    ' copied now (102).
    <Fact>
    Sub GerenciarXML_nota_cancelada_copia_o_evento()
        Preparar("")
        Nota(101, "100")
        Nota(102, "100")
        ' Flags every note of the test as cancelled, so both notes look for their cancellation
        ' event.
        Executar(D & "/Loja.mdb", "update fatura set flag = 'C'")
        Dim aut = Path.Combine(D, "RespostasDanfe", "Autorizadas"), mesXml = Path.Combine(D, "NFC-e", "XML", MesPasta)
        For Each n In {101, 102}
            File.WriteAllText(Path.Combine(aut, "110111" & Chave(n) & "01-proceventoNFE.xml"), "<procEventoNFe/>")
        Next
        Directory.CreateDirectory(mesXml)
        ' 101's XML is already in the month folder and 102's is not, so both paths of copying the
        ' event run.
        File.Copy(Path.Combine(aut, Chave(101) & "-nfe.xml"), Path.Combine(mesXml, Chave(101) & "-nfe.xml"))
        Dim g = Abrir(Of GerenciarXML)()
        Assert.Equal({"OK - Evento de cancelamento", "OK - Evento de cancelamento"}, Xml(g))
        ' Both event files end up in the month folder.
        Assert.Equal(2, Directory.GetFiles(mesXml, "110111*").Length)
        g.Close()
    End Sub

    ' Issue 24: NOTFIS a second time copies the selected note again.
    <Fact>
    Sub GerenciarXML_NOTFIS_de_novo_na_mesma_nota()
        Preparar("")
        Nota(101, "100")
        Dim g = Abrir(Of GerenciarXML)()
        g.DataGridView1.Rows(0).Selected = True
        Clicar(g, "Button5")
        Clicar(g, "Button5")
        ' Counts exact matches, so each of the two NOTFIS runs must report completion.
        Assert.Equal(2, Mensagens.Where(Function(m) m = "Operação concluída.").Count)
        g.Close()
    End Sub

    ' Issue 24: verifying another period on screen writes that period's list and leaves last month's.
    <Fact>
    Sub GerenciarXML_outro_periodo_grava_a_lista_do_seu_mes()
        Preparar("")
        Nota(101, "100")
        Dim g = Abrir(Of GerenciarXML)()
        ' First day of the month before Mes, with Data2 the last day of that month. As in Mes, a
        ' month of 0 rolls back to December.
        g.Data1.Value = DateSerial(Mes.Year, Mes.Month - 1, 1)
        g.Data2.Value = g.Data1.Value.AddMonths(1).AddDays(-1)
        Clicar(g, "Button3")
        Clicar(g, "Button2")
        Dim lista = Path.Combine(D, "NFC-e", "XML", "ListaFatura-")
        Assert.True(File.Exists(lista & g.Data1.Value.ToString("MM-yyyy") & ".pdf"))
        ' Last month's list, written when the manager opened, still holds note 101 after the other
        ' period is verified.
        Assert.Contains("00000101", Rodar("pdftotext", """" & lista & MesPasta & ".pdf"" -").StandardOutput.ReadToEnd)
        g.Close()
    End Sub
End Class
