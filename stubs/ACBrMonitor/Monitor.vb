' Stands in for ACBrMonitor.exe, the fiscal monitor (SAT device, NFC-e to SEFAZ): reads commands from ENT.txt and answers in SAI.txt.
Imports System.Globalization
Imports System.IO
Imports System.Text

' Protocol: each line of ENT.txt is "Object.Method(arg1,arg2,...)" (the closing parenthesis may be missing).
' The answer to each line begins with "OK: text" or "ERRO: reason"; after an OK come "Name=value" lines
' (Chave, Arquivo, nCFe, Recibo, Protocolo, CStat, XMotivo, DTVALIDADE...). SAI.txt appears whole (renamed).
Module Monitor
    ' The till starts it as "<folder>\ACBrMonitor.exe": the folder comes from the path with its backslashes mapped.
    ReadOnly Pasta As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\", "/")) & "/"
    ReadOnly IniMon As String = Path.Combine(Pasta, "ACBrMonitor.ini")
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ReadOnly Latin As Encoding = Encoding.GetEncoding(28591)
    ReadOnly NFe As XNamespace = "http://www.portalfiscal.inf.br/nfe"

    Sub Main()
        ' Under Mono, "mono ACBrMonitor.exe" is named after the runtime, while the till looks for a process
        ' "ACBrMonitor": the runtime starts this program again from a copy of itself named so.
        Dim eu As Process = Process.GetCurrentProcess()
        If Path.GetFileNameWithoutExtension(eu.MainModule.FileName) <> "ACBrMonitor" Then
            Dim copia As String = Path.Combine(Pasta, "ACBrMonitor")
            If Not File.Exists(copia) Then File.Copy(eu.MainModule.FileName, copia)
            Process.Start(copia, """" & Path.Combine(Pasta, "ACBrMonitor.exe") & """")
            Exit Sub
        End If
        ' A relative PathCFe is made absolute, so that the till finds the CF-e where they are saved.
        Dim cfe As String = LerIni("SAT", "PathCFe")
        If Not Path.IsPathRooted(Caminho(cfe)) Then GravarIni("SAT", "PathCFe", Path.Combine(Pasta, If(cfe = "", "CFe", Caminho(cfe))))
        Dim ent As String = Path.Combine(Pasta, "ENT.txt"), sai As String = Path.Combine(Pasta, "SAI.txt")
        Do
            Threading.Thread.Sleep(200)
            If Not File.Exists(ent) Then Continue Do
            Threading.Thread.Sleep(200)
            Dim linhas() As String
            Try
                linhas = Texto(ent).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                File.Delete(ent)
            Catch ex As IOException
                Continue Do
            End Try
            Dim resp As New StringBuilder, sair As Boolean
            For Each l As String In linhas
                If l.Trim = "" Then Continue For
                Try
                    resp.AppendLine(Executar(l.Trim, sair))
                Catch ex As Exception
                    resp.AppendLine("ERRO: " & ex.Message)
                End Try
            Next
            File.WriteAllText(sai & ".tmp", resp.ToString)
            If File.Exists(sai) Then File.Delete(sai)
            File.Move(sai & ".tmp", sai)
            If sair Then Exit Sub
        Loop
    End Sub

    Function Executar(linha As String, ByRef sair As Boolean) As String
        Dim p As Integer = linha.IndexOf("(")
        Dim cmd As String = If(p < 0, linha, linha.Substring(0, p)).Trim.ToUpperInvariant
        Dim args() As String = If(p < 0, New String() {""}, linha.Substring(p + 1).TrimEnd(")"c).Split(","c))
        Dim arq As String = Caminho(args(0))
        Select Case cmd
            ' The status commands answer with fixed text or with values kept in ACBrMonitor.ini,
            ' without querying a SAT device or certificate. ESTADO_OPERACAO is always 0.
            Case "NFE.ATIVO" : Return "OK: Ativo"
            Case "NFE.CERTIFICADODATAVENCIMENTO" : Return "OK: " & LerIni("Certificado", "DataVencimento")
            Case "NFE.CNPJCERTIFICADO" : Return "OK: " & LerIni("Certificado", "CNPJ")
            Case "NFE.ENCERRARMONITOR" : sair = True : Return "OK: Monitor encerrado"
            Case "SAT.INICIALIZAR" : Return "OK: SAT inicializado"
            Case "SAT.CONSULTARSAT" : Return "OK: SAT em operação" & vbCrLf & "NSERIE=" & LerIni("SAT", "NumeroSerie")
            Case "SAT.CONSULTARSTATUSOPERACIONAL"
                Return "OK: Resposta com Sucesso" & vbCrLf & "NSERIE=" & LerIni("SAT", "NumeroSerie") & vbCrLf &
                    "ESTADO_OPERACAO=0" & vbCrLf & "DTVALIDADE=" & LerIni("SAT", "ValidadeCertificado")
            Case "SAT.CRIARENVIARCFE" : Return CriarCFe(arq)
            Case "NFE.CRIARNFE" : Return CriarNFe(arq)
            Case "SAT.IMPRIMIREXTRATOVENDA", "NFE.ASSINARNFE", "NFE.VALIDARNFE", "NFE.ENVIARNFE", "NFE.IMPRIMIRDANFE", "NFE.IMPRIMIRDANFEPDF"
            Case Else : Return "ERRO: Comando não reconhecido: " & linha
        End Select
        If Not File.Exists(arq) Then Return "ERRO: Arquivo não encontrado: " & args(0)
        Dim doc As XDocument = XDocument.Load(arq)
        Select Case cmd
            Case "SAT.IMPRIMIREXTRATOVENDA"
                Dim txt As String = Path.ChangeExtension(arq, ".txt")
                ' The sale extract is written as a text file beside the XML instead of being
                ' printed.
                File.WriteAllLines(txt, Danfe(doc, "Extrato do CF-e SAT"))
                Return "OK: Extrato impresso em " & txt
            Case "NFE.ASSINARNFE"
                Assinar(doc, arq)
                Return "OK: XML assinado" & vbCrLf & "Arquivo=" & arq
            Case "NFE.VALIDARNFE"
                ' Validation checks only that a Signature element exists and that the key's check
                ' digit matches, unlike the real monitor, which validates the XML against the NF-e
                ' schemas.
                If Doc1(doc, "Signature") Is Nothing Then Return "ERRO: XML não assinado: " & args(0)
                If Dig(Chave(doc), 44) <> Chave(doc) Then Return "ERRO: Chave de acesso inválida"
                Return "OK: XML válido"
            Case "NFE.ENVIARNFE" : Return Enviar(doc, arq)
            Case "NFE.IMPRIMIRDANFE"
                Dim txt As String = Path.Combine(Pasta, "Impressos", Path.GetFileNameWithoutExtension(arq) & ".txt")
                Directory.CreateDirectory(Path.GetDirectoryName(txt))
                ' The DANFE goes to a text file under Impressos instead of a printer.
                File.WriteAllLines(txt, Danfe(doc, "DANFE NFC-e"))
                Return "OK: DANFE impresso em " & txt
            Case Else ' NFE.IMPRIMIRDANFEPDF
                Dim pdf As String = Path.Combine(Pasta, "Autorizadas", "PDF", Path.GetFileNameWithoutExtension(arq) & ".pdf")
                Directory.CreateDirectory(Path.GetDirectoryName(pdf))
                GravarPdf(pdf, Danfe(doc, "DANFE NFC-e"))
                Return "OK: Arquivo criado em: " & pdf
        End Select
    End Function

    ' CF-e from the sat.ini the till wrote; key = cUF, yyMM, CNPJ, 59, SAT serial, nCFe, cNF, check digit.
    Function CriarCFe(arq As String) As String
        If Not File.Exists(arq) Then Return "ERRO: Arquivo não encontrado: " & arq
        Dim ini = LerSecoes(arq)
        Dim prods = Secoes(ini, "Produto")
        If prods.Count = 0 Then Return "ERRO: CF-e sem produtos"
        Dim total, pago As Decimal, dets As New List(Of XElement)
        For Each k As String In prods
            Dim s = ini(k), n As String = k.Substring(7)
            Dim vProd As Decimal = Math.Round(Num(V(s, "qCom")) * Num(V(s, "vUnCom")), 2)
            Dim vItem As Decimal = vProd - Num(V(s, "vDesc")) + Num(V(s, "vOutro"))
            total += vItem
            dets.Add(New XElement("det", New XAttribute("nItem", CInt(n)), Grupo("", "prod", s, New XElement("vProd", Dec(vProd)), New XElement("vItem", Dec(vItem))),
                New XElement("imposto", Grupo("", "ICMS", Sec(ini, "ICMS" & n)), Grupo("", "PIS", Sec(ini, "PIS" & n)), Grupo("", "COFINS", Sec(ini, "COFINS" & n)))))
        Next
        Dim mps As New List(Of XElement)
        For Each k As String In Secoes(ini, "Pagto")
            pago += Num(V(ini(k), "vMP"))
            mps.Add(New XElement("MP", New XElement("cMP", V(ini(k), "cMP")), New XElement("vMP", Dec(Num(V(ini(k), "vMP"))))))
        Next
        If pago < total Then Return "ERRO: Pagamentos (" & Dec(pago) & ") não cobrem o total do CF-e (" & Dec(total) & ")"
        ' nCFe and the key come from a counter in ACBrMonitor.ini and the current time, not from a
        ' SAT device.
        Dim nCFe As Integer = CInt(Val(LerIni("SAT", "nCFe"))) + 1
        GravarIni("SAT", "nCFe", nCFe)
        Dim ide = Sec(ini, "Identificacao"), agora As Date = Now
        Dim ch As String = Dig(V(ide, "cUF"), 2) & agora.ToString("yyMM") & Dig(V(Sec(ini, "Emitente"), "CNPJ"), 14) & "59" &
            Dig(V(ide, "nserieSAT"), 9) & Dig(nCFe, 6) & Dig(V(ide, "cNF"), 6)
        ch &= Dv(ch)
        Dim cfe As New XElement("CFe", New XElement("infCFe", New XAttribute("Id", "CFe" & ch), New XAttribute("versao", V(Sec(ini, "infCFe"), "Versao")),
            Grupo("", "ide", ide, New XElement("mod", "59"), New XElement("nCFe", Dig(nCFe, 6)), New XElement("dEmi", agora.ToString("yyyyMMdd")),
                New XElement("hEmi", agora.ToString("HHmmss")), New XElement("cDV", Right(ch, 1))),
            Grupo("", "emit", Sec(ini, "Emitente")), Grupo("", "dest", Sec(ini, "Destinatario")), dets,
            New XElement("total", New XElement("vCFe", Dec(total)), New XElement("vCFeLei12741", Dec(Num(V(Sec(ini, "Total"), "vCFeLei12741"))))),
            New XElement("pgto", mps, New XElement("vTroco", Dec(pago - total))), Grupo("", "infAdic", Sec(ini, "DadosAdicionais"))))
        Dim destino As String = Path.Combine(Caminho(LerIni("SAT", "PathCFe")), "vendas", agora.ToString("yyyyMM"))
        Directory.CreateDirectory(destino)
        Dim nome As String = Path.Combine(destino, "AD" & ch & ".xml")
        cfe.Save(nome)
        Return "OK: Emitido com sucesso" & vbCrLf & "Chave=" & ch & vbCrLf & "nCFe=" & nCFe & vbCrLf & "Arquivo=" & nome
    End Function

    ' NFC-e from the INI of ExportaSimplesINI; key = cUF, yyMM, CNPJ, mod, serie, nNF, tpEmis, cNF, check digit.
    ' The unsigned XML goes to Logs\<key>-nfe.xml, where the till then asks to sign, validate and send it.
    Function CriarNFe(arq As String) As String
        If Not File.Exists(arq) Then Return "ERRO: Arquivo não encontrado: " & arq
        Dim ini = LerSecoes(arq)
        Dim prods = Secoes(ini, "Produto")
        If prods.Count = 0 Then Return "ERRO: NFC-e sem itens"
        Dim vNF As Decimal = Num(V(Sec(ini, "total"), "vNF")), soma, pago As Decimal, dets As New List(Of XElement)
        For Each k As String In prods
            Dim n As String = k.Substring(7)
            dets.Add(New XElement(NFe + "det", New XAttribute("nItem", CInt(n)), Grupo(NFe, "prod", ini(k)),
                New XElement(NFe + "imposto", Grupo(NFe, "ICMS", Sec(ini, "ICMS" & n)), Grupo(NFe, "PIS", Sec(ini, "PIS" & n)), Grupo(NFe, "COFINS", Sec(ini, "COFINS" & n)))))
            soma += Num(V(ini(k), "vProd")) - Num(V(ini(k), "vDesc"))
        Next
        If vNF = 0 Then vNF = soma
        Dim pags As New List(Of XElement)
        For Each k As String In Secoes(ini, "PAG")
            pago += Num(V(ini(k), "vPag"))
            pags.Add(New XElement(NFe + "detPag", New XElement(NFe + "tPag", V(ini(k), "tpag")), New XElement(NFe + "vPag", Dec(Num(V(ini(k), "vPag"))))))
        Next
        If pago < vNF Then Return "ERRO: Pagamentos (" & Dec(pago) & ") não cobrem o total da NFC-e (" & Dec(vNF) & ")"
        Dim ide = Sec(ini, "Identificacao"), emit = Sec(ini, "emitente"), emissao As Date
        If Not Date.TryParse(V(ide, "dhEmi"), CultureInfo.GetCultureInfo("pt-BR"), DateTimeStyles.None, emissao) Then emissao = Now
        Dim md As String = If(V(ide, "Mod") = "", "65", Dig(V(ide, "Mod"), 2))
        Dim ch As String = Dig(V(emit, "cUF"), 2) & emissao.ToString("yyMM") & Dig(V(emit, "CNPJCPF"), 14) & md & Dig(V(ide, "serie"), 3) &
            Dig(V(ide, "nNF"), 9) & Dig(If(V(ide, "tpEmis") = "", "1", V(ide, "tpEmis")), 1) & Dig(V(ide, "cNF"), 8)
        ch &= Dv(ch)
        Dim xml As New XElement(NFe + "NFe", New XElement(NFe + "infNFe", New XAttribute("Id", "NFe" & ch), New XAttribute("versao", "4.00"),
            Grupo(NFe, "ide", ide, New XElement(NFe + "mod", md), New XElement(NFe + "dhEmi", emissao.ToString("yyyy-MM-ddTHH:mm:ss-03:00")), New XElement(NFe + "cDV", Right(ch, 1))),
            Grupo(NFe, "emit", emit), Grupo(NFe, "dest", Sec(ini, "destinatario")), dets,
            New XElement(NFe + "total", Grupo(NFe, "ICMSTot", Sec(ini, "total"), New XElement(NFe + "vNF", Dec(vNF)))),
            New XElement(NFe + "pag", pags, New XElement(NFe + "vTroco", Dec(pago - vNF))), Grupo(NFe, "infAdic", Sec(ini, "DadosAdicionais"))))
        Dim nome As String = Path.Combine(Pasta, "Logs", ch & "-nfe.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(nome))
        xml.Save(nome)
        Return "OK: NFC-e criada" & vbCrLf & "Chave=" & ch & vbCrLf & "Arquivo=" & nome
    End Function

    ' A digest of infNFe stands for the signature.
    Sub Assinar(doc As XDocument, arq As String)
        If Doc1(doc, "Signature") IsNot Nothing Then Exit Sub
        ' The signature is a SHA-1 digest of the infNFe text, stored as both DigestValue and
        ' SignatureValue. No certificate is used here, unlike the real monitor, which signs with
        ' the configured digital certificate.
        Dim dig As String = Convert.ToBase64String(Security.Cryptography.SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(Doc1(doc, "infNFe").ToString)))
        Dim ds As XNamespace = "http://www.w3.org/2000/09/xmldsig#"
        doc.Root.Add(New XElement(ds + "Signature", New XElement(ds + "SignedInfo", New XElement(ds + "DigestValue", dig)), New XElement(ds + "SignatureValue", dig)))
        doc.Save(arq)
    End Sub

    ' Authorises: nfeProc (NFe + protNFe, cStat 100) saved in RespostasDanfe\Autorizadas\<key>-nfe.xml.
    Function Enviar(doc As XDocument, arq As String) As String
        ' Sending never contacts SEFAZ. Every call is authorised with cStat 100, and the protocol
        ' number comes from a local counter in ACBrMonitor.ini.
        Assinar(doc, arq)
        Dim ch As String = Chave(doc), agora As Date = Now
        Dim nProt As Long = CLng(Val(LerIni("NFe", "nProt"))) + 1
        GravarIni("NFe", "nProt", nProt)
        Dim prot As String = "1" & Dig(Left(ch, 2), 2) & agora.ToString("yy") & Dig(nProt, 10)
        Dim recibo As String = Dig(Left(ch, 2), 2) & "1" & agora.ToString("yyMMddHHmmss")
        Dim motivo As String = "Autorizado o uso da NF-e"
        Dim proc As New XElement(NFe + "nfeProc", New XAttribute("versao", "4.00"), Doc1(doc, "NFe"),
            New XElement(NFe + "protNFe", New XAttribute("versao", "4.00"), New XElement(NFe + "infProt",
                New XElement(NFe + "tpAmb", Doc1(doc, "tpAmb")?.Value), New XElement(NFe + "verAplic", "ACBrMonitor"), New XElement(NFe + "chNFe", ch),
                New XElement(NFe + "dhRecbto", agora.ToString("yyyy-MM-ddTHH:mm:ss-03:00")), New XElement(NFe + "nProt", prot),
                New XElement(NFe + "digVal", Doc1(doc, "DigestValue").Value), New XElement(NFe + "cStat", "100"), New XElement(NFe + "xMotivo", motivo))))
        Dim nome As String = Path.Combine(Pasta, "RespostasDanfe", "Autorizadas", ch & "-nfe.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(nome))
        proc.Save(nome)
        Return "OK: " & motivo & vbCrLf & "Chave=" & ch & vbCrLf & "Recibo=" & recibo & vbCrLf & "Protocolo=" & prot & vbCrLf &
            "CStat=100" & vbCrLf & "XMotivo=" & motivo & vbCrLf & "Arquivo=" & nome
    End Function

    ' Text of the DANFE / extract, from a CF-e or an NF-e.
    Function Danfe(doc As XDocument, titulo As String) As List(Of String)
        Dim emit = Doc1(doc, "emit"), l As New List(Of String) From {V1(emit, "xNome"), "CNPJ: " & V1(emit, "CNPJ") & V1(emit, "CNPJCPF"), titulo, ""}
        For Each d As XElement In Docs(doc, "det")
            l.Add(V1(d, "cProd") & " " & V1(d, "xProd") & "  " & V1(d, "qCom") & " x " & V1(d, "vUnCom") & " = " & Dec(Num(V1(d, "vProd"))))
        Next
        l.Add("TOTAL R$ " & V1(doc, "vCFe") & V1(doc, "vNF"))
        For Each p As XElement In Docs(doc, "MP").Concat(Docs(doc, "detPag"))
            l.Add("Pagamento " & V1(p, "cMP") & V1(p, "tPag") & ": " & V1(p, "vMP") & V1(p, "vPag"))
        Next
        l.Add("Chave: " & Chave(doc))
        If Doc1(doc, "nProt") IsNot Nothing Then l.Add("Protocolo: " & V1(doc, "nProt") & " " & V1(doc, "dhRecbto"))
        Return l
    End Function

    ' A one-page PDF with the lines in Helvetica.
    Sub GravarPdf(arq As String, linhas As List(Of String))
        Dim txt As New StringBuilder("BT /F1 9 Tf 30 810 Td 11 TL")
        For Each l As String In linhas
            txt.Append(" (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
        Next
        txt.Append(" ET")
        Dim objs() As String = {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>",
            "<</Type/Page/Parent 2 0 R/MediaBox[0 0 595 842]/Resources<</Font<</F1 4 0 R>>>>/Contents 5 0 R>>",
            "<</Type/Font/Subtype/Type1/BaseFont/Helvetica/Encoding/WinAnsiEncoding>>",
            "<</Length " & txt.Length & ">>stream" & vbLf & txt.ToString & vbLf & "endstream"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf), pos As New List(Of Integer)
        For i As Integer = 0 To objs.Length - 1
            pos.Add(pdf.Length)
            pdf.Append(i + 1 & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & objs.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each p As Integer In pos
            pdf.Append(p.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer<</Size " & objs.Length + 1 & "/Root 1 0 R>>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(arq, pdf.ToString, Latin)
    End Sub

    ' ---- helpers ----

    ' Windows paths from the till: "\" becomes "/", and each part is looked up ignoring case.
    Function Caminho(s As String) As String
        s = If(s, "").Trim.Replace("\", "/")
        Do While s.Contains("//")
            s = s.Replace("//", "/")
        Loop
        If s = "" OrElse File.Exists(s) OrElse Directory.Exists(s) Then Return s
        Dim atual As String = If(s.StartsWith("/"), "/", "")
        For Each parte As String In s.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim base As String = If(atual = "", ".", atual), achado As String = Nothing
            If Directory.Exists(base) Then achado = Directory.GetFileSystemEntries(base).Select(Function(e) Path.GetFileName(e)).FirstOrDefault(Function(e) String.Equals(e, parte, StringComparison.OrdinalIgnoreCase))
            atual = Path.Combine(atual, If(achado, parte))
        Next
        Return atual
    End Function

    ' UTF-8 when valid, else Latin-1.
    Function Texto(arq As String) As String
        Dim b() As Byte = File.ReadAllBytes(arq)
        Try
            Return New UTF8Encoding(False, True).GetString(b).TrimStart(ChrW(&HFEFF))
        Catch ex As DecoderFallbackException
            Return Latin.GetString(b)
        End Try
    End Function

    Function LerSecoes(arq As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim d As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        Dim s As Dictionary(Of String, String) = Nothing
        For Each l As String In Texto(arq).Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim t As String = l.Trim
            If t.StartsWith("[") AndAlso t.Contains("]") Then
                s = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                d(t.Substring(1, t.IndexOf("]") - 1).Trim) = s
            ElseIf s IsNot Nothing AndAlso t.Contains("=") Then
                s(t.Substring(0, t.IndexOf("=")).Trim) = t.Substring(t.IndexOf("=") + 1).Trim
            End If
        Next
        Return d
    End Function

    ' Sections named prefix + number, in order.
    Function Secoes(ini As Dictionary(Of String, Dictionary(Of String, String)), prefixo As String) As List(Of String)
        Return ini.Keys.Where(Function(k) k.Length > prefixo.Length AndAlso k.StartsWith(prefixo, StringComparison.OrdinalIgnoreCase) AndAlso
            k.Substring(prefixo.Length).All(AddressOf Char.IsDigit)).OrderBy(Function(k) CInt(k.Substring(prefixo.Length))).ToList
    End Function

    Function Sec(ini As Dictionary(Of String, Dictionary(Of String, String)), nome As String) As Dictionary(Of String, String)
        Return If(ini.ContainsKey(nome), ini(nome), New Dictionary(Of String, String))
    End Function

    Function V(s As Dictionary(Of String, String), chave As String) As String
        Return If(s IsNot Nothing AndAlso s.ContainsKey(chave), s(chave), "")
    End Function

    ' An XML group with the given elements, then the section's other filled keys.
    Function Grupo(ns As XNamespace, tag As String, s As Dictionary(Of String, String), ParamArray extra() As Object) As XElement
        Dim e As New XElement(ns + tag, extra)
        For Each kv In s
            If kv.Value <> "" AndAlso kv.Key.All(AddressOf Char.IsLetterOrDigit) AndAlso
                Not e.Elements.Any(Function(x) String.Equals(x.Name.LocalName, kv.Key, StringComparison.OrdinalIgnoreCase)) Then e.Add(New XElement(ns + kv.Key, kv.Value))
        Next
        Return e
    End Function

    Function Doc1(c As XContainer, nome As String) As XElement
        Return Docs(c, nome).FirstOrDefault
    End Function

    Function Docs(c As XContainer, nome As String) As IEnumerable(Of XElement)
        Return c.Descendants.Where(Function(e) e.Name.LocalName = nome)
    End Function

    Function V1(c As XContainer, nome As String) As String
        Return If(Doc1(c, nome)?.Value, "")
    End Function

    Function Chave(doc As XDocument) As String
        Return Mid(If(Doc1(doc, "infNFe"), Doc1(doc, "infCFe"))?.Attribute("Id")?.Value, 4)
    End Function

    ' "1.234,50", "1234,50", "12,5" and "1234.50" all read as numbers.
    Function Num(s As String) As Decimal
        s = If(s, "").Trim
        If s.Contains(",") Then s = s.Replace(".", "").Replace(",", ".")
        Dim r As Decimal
        Decimal.TryParse(s, NumberStyles.Any, Inv, r)
        Return r
    End Function

    Function Dec(v As Decimal) As String
        Return v.ToString("0.00", Inv)
    End Function

    ' Only the digits, zero-filled on the left to n, keeping the last n.
    Function Dig(s As Object, n As Integer) As String
        Dim d As String = New String(CStr(If(s, "")).Where(AddressOf Char.IsDigit).ToArray).PadLeft(n, "0"c)
        Return d.Substring(d.Length - n)
    End Function

    ' Modulo-11 check digit, weights 2 to 9 from the right.
    Function Dv(c As String) As String
        Dim soma As Integer, peso As Integer = 2
        For i As Integer = c.Length - 1 To 0 Step -1
            soma += (AscW(c(i)) - 48) * peso
            peso = If(peso = 9, 2, peso + 1)
        Next
        Dim r As Integer = soma Mod 11
        Return If(r < 2, "0", CStr(11 - r))
    End Function

    Function LerIni(secao As String, chave As String) As String
        Return V(Sec(LerSecoes(IniMon), secao), chave)
    End Function

    Sub GravarIni(secao As String, chave As String, valor As Object)
        Dim l As New List(Of String)(File.ReadAllLines(IniMon, Latin)), s As Integer = -1
        For i As Integer = 0 To l.Count
            Dim t As String = If(i < l.Count, l(i).Trim, "[")
            If t.StartsWith("[") Then
                If s >= 0 Then l.Insert(i, chave & "=" & valor) : Exit For
                If String.Equals(t.Trim("["c, "]"c), secao, StringComparison.OrdinalIgnoreCase) Then s = i
            ElseIf s >= 0 AndAlso t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("=")).Trim, chave, StringComparison.OrdinalIgnoreCase) Then
                l(i) = chave & "=" & valor : Exit For
            End If
        Next
        If s < 0 Then l.Add("[" & secao & "]") : l.Add(chave & "=" & valor)
        File.WriteAllLines(IniMon, l, Latin)
    End Sub
End Module
