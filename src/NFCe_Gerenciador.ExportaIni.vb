Imports Reports

Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

#Region "emissao NFe em arquivo TXT"

    ''' <summary>
    ''' Builds the whole INI-style text for one note in the form field ws_linha, section by section:
    ''' identification, issuer, recipient, a group of sections per item, totals, transport, payments
    ''' and additional data. It then hands the text to LogSefaz.log. The invoice, items, state and
    ''' company are loaded here. Cliente, Endereço, ws_cpf, ListadePedidos and frmFormasPagtoDireto
    ''' must already describe the current sale. A missing invoice, item list, state or product, or a
    ''' blank NCM, shows a MsgBox and ends the call with no file. Nothing assigns the function's
    ''' result, so callers receive Nothing.
    ''' </summary>
    Public Function ExportaSimplesINI(ByVal NúmeroDaNota As String) As Object
        Decimais = 2
        Dim ws_NumPag As Integer
        Dim ws_totalNotaItem, ws_ValorProduto As Decimal
        Dim ws_indPag As String
        ' ide_finNFe starts at 1 and is written as finNFe. The loop sets it to 1 again, but only
        ' after [Identificacao] is already in the text.
        Dim ide_finNFe As Integer = 1
        Dim ws_Descrição As String
        Dim ws_ImpostoFederal As Decimal
        Dim dest_Fone As String
        ' ws_Rpa holds the RPA percentage rounded to two places. It is set only inside the item
        ' loop, and only when the RPA key is not blank, so otherwise it stays 0.
        Dim ws_Rpa As Decimal
        Dim ws_TotalCredICMSSN As Decimal
        Dim ws_Prod_EAN As String
        ' sequencia counts loop passes and always equals item + 1, the number used in the section
        ' names.
        Dim sequencia, ws_SerieNfe As Integer
        Dim Prod_CFOP As String
        Dim ws_total, ws_TotalNotaCalculado As Decimal
        Dim txt_versao As String
        Dim ide_tpEmis As Integer
        Dim ws_verProc As String
        Dim ws_RateioFrete, ws_RateioDespesas, ws_desconto, ws_BaseIcmsOpPropria, ICM_Aliq_ICM, ws_BaseCredICMSSN As Decimal
        Dim sit_tributaria, ws_Stribipi As String
        Dim ws_totalCalculado, ws_totalNotaDireto, ws_aRecolherPis, ws_aRecolherCofins As Decimal
        Dim ws_ObsImpostos As String = ""
        Dim ws_RegistraPis, ws_RegistraCofins, ws_ProdCod As String
        Dim ws_vCredICMSSN As Decimal
        Dim item, ws_i As Integer
        Dim ws_Aliq_Pis, ws_Aliq_Cofins As String
        Dim ICMS_Qtrib As String
        Dim val_pis, val_cofins As Decimal
        Dim ws_Ibge, ws_ibgeEstado As String
        ' Obs is a form field appended to during the export; clearing it keeps a previous note's
        ' text out of this one.
        Obs = ""
        ' The company is read from the form's CódigoDaEmpresa before the invoice is checked, so it
        ' is loaded even when the note turns out to be missing. Its Regime, Estado and Ibge later
        ' drive CRT, the CST/CSOSN choice, the RJ FCP rules and cUF.
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        ' The invoice is looked up by number and the form's Modelo together, so Modelo must be set
        ' before the call. The same Modelo is written as Mod and decides tpImp.
        Fatura = oFatura.ConsultarFaturaPorNúmero(NúmeroDaNota, Modelo)
        If Fatura Is Nothing Then
            ' A missing invoice ends the call after this message, with no text built and no file
            ' written.
            MsgBox("Nota Fiscal Não Localizada.", MsgBoxStyle.Critical)
        Else
            ' Items are read with the form's Tipo as it stands on entry. Tipo is set to "1" only
            ' further down, so a later call starts from the "1" this one leaves unless Tipo is set
            ' again in between.
            ListaItensNota = oListaItensNota.ConsultarItensNota(NúmeroDaNota, Tipo)
            If ListaItensNota Is Nothing Then
                ' With no item list the message gives no detail, and the function returns without
                ' building text or writing a file.
                MsgBox("Erro Durante Leitura dos Itens da Nota.")
            Else
                ' With no state on the invoice, or one that estados lacks, the export stops here and
                ' writes no file.
                If IsDBNull(Fatura.Estado) Then Estado = Nothing Else Estado = oEstados.ConsultarEstadoPorsigla(Fatura.Estado)
                If Estado Is Nothing Then
                    MsgBox("Verificar Estado do cliente no endereço.", MsgBoxStyle.Critical)
                    Exit Function
                End If
                WS_Opção = ""
                ' A blank SerieNfe means series 1; a non-numeric value makes CInt throw.
                If Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim <> "" Then
                    ws_SerieNfe = CInt(Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim)
                Else
                    ws_SerieNfe = 1
                End If
                ' indPres here and IndIEDest below are form fields. The file itself gets the
                ' literals indPres=1 and IndIEDest=9, so changing these assignments alone does not
                ' change the output.
                indPres = "1"
                If UCase(Trim(Fu_le_Meuini("notafiscal", "Homologacao", 3))) = "S" Then
                End If
                ' idDest = "1" marks a domestic sale. It selects the domestic branch for the
                ' recipient document and address, uTrib, the ICMS CST/CSOSN and the totals, and
                ' keeps [Exporta] out. Setting it to "3" switches all of those to the foreign
                ' layout at once.
                idDest = "1"
                indFinal = "1"
                ' Tipo is assigned after the item read above, so this value only matters to later
                ' readers of the form field, including the next call to this function.
                Tipo = "1"
                IndIEDest = "9"
                ' Both rates are read only when the pis key is set. The cofins key has no blank
                ' check of its own, and CDec throws on non-numeric text.
                If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                    PercPis = CDec(Trim(Fu_le_Meuini("Produtos", "pis", 10)))
                    PercCofins = CDec(Trim(Fu_le_Meuini("Produtos", "cofins", 10)))
                Else
                    PercPis = 0
                    PercCofins = 0
                End If
                ' ws_percRPA is a form field set from the RPA key without rounding. The credit
                ' math in the loop uses ws_Rpa, which is read again from the same key on each
                ' item. A non-numeric RPA makes CDec throw here.
                If Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
                    ws_percRPA = CDec(Fu_le_Meuini("NotaFiscal", "RPA", 5))
                End If
                ' versao 4.00 goes into [infNFe] and verProc 2.0 into Identificacao. ide_tpEmis 1
                ' is the normal emission type and is written as tpEmis.
                txt_versao = "4.00"
                ws_verProc = "2.0"
                ide_tpEmis = 1
                ws_RateioFrete = 0
                ws_total = 0
                ' ws_desconto first holds the invoice discount so the computed total below can
                ' subtract it. The loop then replaces it with each item's own discount.
                ws_desconto = Fatura.Desconto
                ' Prod_CFOP starts as the first four characters returned by RetornaNúmero for the
                ' invoice's Natureza. Every item overwrites it with its own Cfop before the CFOP
                ' line is written, so only item values reach the file.
                Prod_CFOP = Mid(RetornaNúmero(Fatura.Natureza), 1, 4)
                sit_tributaria = Fatura.Natureza
                ' The state's Icms rate, or 0 when the column is DBNull, is used only for the
                ' own-operation ICMS message after the loop.
                If Not IsDBNull(Estado.Icms) Then
                    ICM_Aliq_ICM = Estado.Icms
                Else
                    ICM_Aliq_ICM = 0
                End If
                ' ws_TotalNotaCalculado = products + IPI + ST + freight − discount. For example,
                ' 100 + 5 + 3 + 2 − 10 = 100.
                ws_TotalNotaCalculado = Format((Fatura.TotalProdutos + Fatura.ValorIpi + Fatura.IcmSubst + Fatura.Frete) - ws_desconto, "")
                If Not IsDBNull(Trim(Empresa.Ibge)) Then
                    ws_Ibge = Trim(Empresa.Ibge)
                    ' The first two digits of the IBGE municipality code are the state code,
                    ' written later as cUF.
                    ws_ibgeEstado = Mid(Empresa.Ibge, 1, 2)
                End If
                ' Emissão and Saída are read as dd/MM/yyyy by position: characters 7–10 give the
                ' year, 4–5 the month and 1–2 the day. They are rebuilt as year-month-day with the
                ' current time and a -0300 offset. These fields are not written to the file; dhEmi
                ' uses Now().
                ws_DataEmissão = CDate(Mid(Fatura.Emissão, 7, 4) & "-" & Mid(Fatura.Emissão, 4, 2) & "-" & Mid(Fatura.Emissão, 1, 2) & "T" & TimeOfDay & "-0300")
                ws_DataSaída = CDate(Mid(Fatura.Saída, 7, 4) & "-" & Mid(Fatura.Saída, 4, 2) & "-" & Mid(Fatura.Saída, 1, 2) & "T" & TimeOfDay & "-0300")
                ' This is a plain assignment, not a concatenation. ws_linha is a form field, and
                ' this starts it afresh so text from a previous export is dropped. Every later
                ' line appends to it with CRLF endings.
                ws_linha = "[infNFe]" & vbCrLf
                ws_linha = ws_linha & "versao =" & txt_versao & vbCrLf
                ws_linha = ws_linha & vbCrLf
                ws_linha = ws_linha & "[Identificacao]" & vbCrLf
                ws_linha = ws_linha & "natOp=VENDA" & vbCrLf
                ' indPag takes ws_indPag, which this function declares but never assigns, so the
                ' key is written with an empty value.
                ws_linha = ws_linha & "indPag=" & ws_indPag & vbCrLf
                ws_linha = ws_linha & "Mod=" & Modelo & vbCrLf
                ' nNF takes characters 3–8 of the note number as a number, so leading zeros drop:
                ' "01000123" gives 123. cNF keeps them, giving "99000123".
                ws_linha = ws_linha & "nNF=" & Val(Mid(NúmeroDaNota, 3, 6)) & vbCrLf
                ws_linha = ws_linha & "cNF=99" & Mid(NúmeroDaNota, 3, 6) & vbCrLf
                ws_linha = ws_linha & "serie=" & ws_SerieNfe & vbCrLf
                ' Emissao and dhEmi both take Now() converted to text by default, so their format
                ' follows the machine's date and time settings. The invoice's own Emissão date
                ' parsed above does not reach them.
                ws_linha = ws_linha & "Emissao=" & Now() & vbCrLf
                ws_linha = ws_linha & "dhEmi=" & Now() & vbCrLf
                ' The exit is the current date and time. With Horasaida = S and
                ' AtrasarDuasHorasNaSaida = S it is moved back two hours, to the day before when
                ' that crosses midnight.
                If Fu_le_Meuini("NotaFiscal", "Horasaida", 3) = "S" Then
                    If Fu_le_Meuini("NotaFiscal", "AtrasarDuasHorasNaSaida", 3).Trim.ToUpper = "S" Then
                        ' The delayed branch uses the culture's "G" pattern for a single DateTime.
                        ' The other branches join Today() and TimeOfDay with a space, so the Saida
                        ' text can differ in shape between the cases.
                        ws_linha = ws_linha & "Saida=" & Now.AddHours(-2).ToString("G") & vbCrLf
                    Else
                        ws_linha = ws_linha & "Saida=" & Today() & " " & TimeOfDay & vbCrLf
                    End If
                Else
                    ws_linha = ws_linha & "Saida=" & Today() & " " & TimeOfDay & vbCrLf
                End If
                ' tpNF=1 is written for every note; the invoice's tipo only decides tpNota further
                ' down.
                ws_linha = ws_linha & "tpNF=1" & vbCrLf
                ws_linha = ws_linha & "idDest=" & idDest & vbCrLf
                ws_linha = ws_linha & "tpEmis=" & ide_tpEmis & vbCrLf
                ws_linha = ws_linha & "finNFe=" & ide_finNFe & vbCrLf
                ws_linha = ws_linha & "indFinal=" & indFinal & vbCrLf
                ' TpEmis=1 repeats tpEmis under a key with different casing, and both carry 1.
                ws_linha = ws_linha & "TpEmis=1" & vbCrLf
                ' Model 65 prints as the NFC-e DANFE (tpImp 4); other models use tpImp 3.
                If Modelo = "65" Then
                    ws_linha = ws_linha & "tpImp=4" & vbCrLf
                Else
                    ws_linha = ws_linha & "tpImp=3" & vbCrLf
                End If
                ws_linha = ws_linha & "indPres=1" & vbCrLf
                ' modFrete=9 is written here and again in [Transportador], so the two places must
                ' change together.
                ws_linha = ws_linha & "modFrete=9" & vbCrLf
                ws_linha = ws_linha & "procEmi=0" & vbCrLf
                ws_linha = ws_linha & "verProc=" & ws_verProc & vbCrLf
                ' dhCont=0 and an empty xJust are written for every note, in line with the fixed
                ' normal emission type.
                ws_linha = ws_linha & "dhCont=0" & vbCrLf
                ws_linha = ws_linha & "xJust=" & vbCrLf
                ' Homologacao = S selects the test environment (tpAmb 2); anything else is
                ' production.
                If UCase(Trim(Fu_le_Meuini("notafiscal", "Homologacao", 3))) = "S" Then
                    ws_linha = ws_linha & "tpAmb=2" & vbCrLf
                Else
                    ws_linha = ws_linha & "tpAmb=1" & vbCrLf
                End If
                ' Fatura.tipo is trimmed and compared in upper case, so "s" also gives tpNota=1.
                ' Any other value, blank included, gives 0.
                If UCase(Trim(Fatura.tipo)) = "S" Then
                    ws_linha = ws_linha & "tpNota=1" & vbCrLf
                Else
                    ws_linha = ws_linha & "tpNota=0" & vbCrLf
                End If
                ' indIntermed is left empty. The next line writes a single space as a separator
                ' line before [emitente].
                ws_linha = ws_linha & "indIntermed=" & vbCrLf
                ws_linha = ws_linha & " " & vbCrLf
                ws_linha = ws_linha & "[emitente] " & vbCrLf
                ' The issuer's CNPJ and state registration are trimmed but otherwise sent as
                ' stored, punctuation included. The issuer phone, by contrast, passes through
                ' EliminaPontoseBarras.
                ws_linha = ws_linha & "CNPJCPF=" & Empresa.cgc.Trim & vbCrLf
                ws_linha = ws_linha & "IE =" & Empresa.IEstadual.Trim & vbCrLf
                ws_linha = ws_linha & "IM=" & vbCrLf
                ws_linha = ws_linha & "CNAE =" & vbCrLf
                ' The company name is limited to 60 characters.
                ws_linha = ws_linha & "xNome=" & Mid(Empresa.NomeEmpresa, 1, 60) & vbCrLf
                ' xFant, like xNome, is sent without SubstituiAcentos, while the street, district
                ' and city pass through it.
                ws_linha = ws_linha & "xFant=" & Empresa.Fantasia & vbCrLf
                ' CRT is the company Regime as stored. The same value later decides between CST
                ' and CSOSN in each [ICMSnnn] section.
                ws_linha = ws_linha & "CRT=" & Empresa.Regime & vbCrLf
                ws_linha = ws_linha & "xLgr=" & SubstituiAcentos(Empresa.Endereço) & vbCrLf
                ws_linha = ws_linha & "nro=" & Trim(Empresa.Numero) & vbCrLf
                ws_linha = ws_linha & "xCpl =" & Empresa.EndEntrega & vbCrLf
                ws_linha = ws_linha & "xBairro=" & SubstituiAcentos(Empresa.Bairro) & vbCrLf
                ' The IBGE code is used three ways: cMun, cMunFG and, through its first two
                ' characters, cUF. For example, a code starting with 35 gives cUF=35.
                ws_linha = ws_linha & "cMun=" & Empresa.Ibge & vbCrLf
                ws_linha = ws_linha & "xMun=" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
                ws_linha = ws_linha & "UF =" & Empresa.Estado & vbCrLf
                ws_linha = ws_linha & "CEP =" & Empresa.Cep & vbCrLf
                ' 1058 is Brazil's country code.
                ws_linha = ws_linha & "cPais = 1058" & vbCrLf
                ws_linha = ws_linha & "xPais = BRASIL" & vbCrLf
                ws_linha = ws_linha & "cMunFG=" & Empresa.Ibge & vbCrLf
                ws_linha = ws_linha & "cUF=" & Mid(Empresa.Ibge, 1, 2) & vbCrLf
                ws_linha = ws_linha & "fone =" & EliminaPontoseBarras(Empresa.Fone) & vbCrLf
                ws_linha = ws_linha & vbCrLf
                ws_linha = ws_linha & "[destinatario]" & vbCrLf
                ' idDest is set to "1" earlier in this function, so the foreign-destination
                ' branches are reached only if that assignment changes.
                If idDest = "3" Then
                    ' For a foreign buyer, the stored document with punctuation stripped and cut
                    ' to 14 characters goes into idEstrangeiro, and CNPJCPF is left empty.
                    ws_linha = ws_linha & "idEstrangeiro =" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf
                    ws_linha = ws_linha & "CNPJCPF=" & vbCrLf
                Else
                    ws_linha = ws_linha & "idEstrangeiro =" & vbCrLf
                    ' A CPF entered at the till takes precedence over the customer record. The
                    ' record value has punctuation stripped and is cut to 14 characters.
                    If ws_cpf.Trim <> "" Then
                        ' The test trims ws_cpf, but the line writes its untrimmed value.
                        ws_linha = ws_linha & "CNPJCPF=" & ws_cpf & vbCrLf
                    Else
                        ws_linha = ws_linha & "CNPJCPF=" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf
                    End If
                End If
                ' The customer name has accents replaced and is cut to 60 characters, the same
                ' limit as the issuer name. Cliente is not loaded here, so it must describe the
                ' buyer before the call.
                ws_linha = ws_linha & "xNome=" & Mid(SubstituiAcentos(Cliente.RazaoSocial), 1, 60) & vbCrLf
                ' Both person types are sent as IndIEDest 9 with an empty IE.
                If Cliente.Pessoa = "J" Then
                    ws_linha = ws_linha & "IndIEDest=9" & vbCrLf
                    ws_linha = ws_linha & "IE =" & vbCrLf
                Else
                    ws_linha = ws_linha & "IndIEDest=9" & vbCrLf
                    ws_linha = ws_linha & "IE =" & vbCrLf
                End If
                ' ISUF is always written empty.
                ws_linha = ws_linha & "ISUF=" & vbCrLf
                ' When an accounting address is configured, it is added to the customer's email
                ' after a ";". With no customer email, it is sent alone.
                If Fu_le_Meuini("SAT", "EmailContabilidade", 300).Trim <> "" Then
                    If Cliente.Email.Trim <> "" Then
                        ws_linha = ws_linha & "Email=" & Trim(Cliente.Email) & ";" & Fu_le_Meuini("SAT", "EmailContabilidade", 300).Trim & vbCrLf
                    Else
                        ws_linha = ws_linha & "Email=" & Fu_le_Meuini("SAT", "EmailContabilidade", 300).Trim & vbCrLf
                    End If
                Else
                    ' Without the accounting key, the customer email is sent trimmed, or empty
                    ' when the customer has none.
                    ws_linha = ws_linha & "Email=" & Trim(Cliente.Email) & vbCrLf
                End If
                ' Code 202 adds the ST value and code 203 adds the ST base into ws_BaseIcmsOpPropria,
                ' which feeds the own-operation message after the loop.
                ws_linha = ws_linha & "xLgr=" & Mid(Trim(SubstituiAcentos(Endereço.Rua)) & " ", 1, 60) & vbCrLf
                ' A blank street number is sent as S/N.
                ws_linha = ws_linha & "nro=" & IIf(Trim(Endereço.Numero) = "", "S/N", Trim(Endereço.Numero)) & vbCrLf
                ' The space is added before Trim, so Trim removes it again. The complement ends up
                ' trimmed and at most 60 characters long.
                ws_linha = ws_linha & "xCpl =" & Mid(Trim(SubstituiAcentos(Endereço.Complemento) & " "), 1, 60) & vbCrLf
                ws_linha = ws_linha & "xBairro=" & Mid(Trim(SubstituiAcentos(Endereço.Bairro)), 1, 60) & vbCrLf
                If idDest = "3" Then
                    ' The foreign layout writes fixed municipality, city, UF and CEP values. It
                    ' takes the country code from Endereço.CodMunicípio and the country name from
                    ' Endereço.Complemento.
                    ws_linha = ws_linha & "cMun =9999999" & vbCrLf
                    ws_linha = ws_linha & "xMun=EXTERIOR" & vbCrLf
                    ws_linha = ws_linha & "UF=EX" & vbCrLf
                    ws_linha = ws_linha & "CEP =00000000" & vbCrLf
                    ws_linha = ws_linha & "cPais = " & Endereço.CodMunicípio & vbCrLf
                    ws_linha = ws_linha & "xPais = " & Endereço.Complemento & vbCrLf
                Else
                    ' Domestic addresses use the stored municipality code and the city with
                    ' accents replaced, cut to 60. The UF is upper-cased and the CEP is passed
                    ' through RetornaNúmero.
                    ws_linha = ws_linha & "cMun =" & Trim(Endereço.CodMunicípio) & vbCrLf
                    ws_linha = ws_linha & "xMun=" & Mid(Trim(SubstituiAcentos(Endereço.Cidade)), 1, 60) & vbCrLf
                    ws_linha = ws_linha & "UF=" & UCase(Trim(Endereço.Estado)) & vbCrLf
                    ws_linha = ws_linha & "CEP =" & RetornaNúmero(Trim(Endereço.CEP)) & vbCrLf
                    ws_linha = ws_linha & "cPais = 1058" & vbCrLf
                    ws_linha = ws_linha & "xPais = BRASIL" & vbCrLf
                End If

                ' fone is written from dest_Fone, which is declared here without a value, so the
                ' recipient phone goes out empty.
                ws_linha = ws_linha & "fone =" & dest_Fone & vbCrLf
                ws_linha = ws_linha & vbCrLf
                ' Running totals for the item loop are zeroed here. ws_BaseIcmsOpPropria and
                ' ws_TotalCredICMSSN are each assigned twice, and the second assignment changes
                ' nothing.
                ws_BaseIcmsOpPropria = 0
                sequencia = 0
                ws_TotalCredICMSSN = 0
                ws_totalCalculado = 0
                ws_totalNotaDireto = 0
                ws_aRecolherPis = 0
                ws_aRecolherCofins = 0
                ws_BaseCredICMSSN = 0
                ws_BaseIcmsOpPropria = 0
                ws_vCredICMSSN = 0
                ws_TotalCredICMSSN = 0
                ' This blocks the form's thread for two seconds before the item loop.
                Threading.Thread.Sleep(2000)
                ' Form-level discount state is reset before the items are read: the total, the
                ' launch list and the exchange discount.
                ws_DescontoTotal = 0
                ws_lctoDesconto.Clear()
                ws_descontoTroca = 0
                ' Each item's sections share the number item index + 1 padded to three digits, so
                ' item 0 writes [Produto001], [ICMS001] and so on.
                For item = 0 To ListaItensNota.Count - 1
                    sequencia = sequencia + 1
                    ' Code 99999 adds to Obs the description and total of the items from index 1
                    ' onward, formatted like "R$ 1.234,50" under pt-BR.
                    If Trim(ListaItensNota(item).Código) = "99999" Then
                        ' The inner loop starts at index 1 no matter which position holds the
                        ' 99999 item. It runs once for each 99999 item, so two such items add the
                        ' same list to Obs twice.
                        For ws_i = 1 To ListaItensNota.Count - 1
                            Obs = Obs & " - " & Trim(ListaItensNota(ws_i).Descrição) & " R$ " & Format(ListaItensNota(ws_i).Total, "###,##0.00") & ", "
                        Next
                    End If
                    ' Freight share, discount and other expenses are overwritten for each item,
                    ' not summed.
                    ws_RateioFrete = ListaItensNota(item).rateioFrete
                    ws_desconto = ListaItensNota(item).desconto
                    ws_RateioDespesas = ListaItensNota(item).RateioDespesas
                    ' Only items with a positive quantity count toward ws_total and
                    ' ws_totalNotaItem. A DBNull substitution value is replaced by 0 on the item
                    ' object itself, so later reads see 0.
                    If ListaItensNota(item).Qtde > 0 Then
                        If IsDBNull(ListaItensNota(item).ValorIcmsSubst) Then
                            ListaItensNota(item).ValorIcmsSubst = 0
                        End If
                        ' Format turns each product into text with group separators and two
                        ' decimals, and the addition converts it back to a number under the
                        ' current culture. Rounding therefore happens per item. For example, 3 ×
                        ' 12.50 with 1.20 of ST adds 37.50 + 1.20 = 38.70 to ws_total.
                        ws_total = ws_total + Format(ListaItensNota(item).Qtde * ListaItensNota(item).Unitário, "###,##0.00") + Format(ListaItensNota(item).ValorIcmsSubst, "###,##0.00")
                        ' ws_totalNotaItem also adds the item's IPI. For example, 37.50 of goods,
                        ' 2.00 of IPI and 1.20 of ST add 40.70.
                        ws_totalNotaItem = ws_totalNotaItem + Format((ListaItensNota(item).Qtde * ListaItensNota(item).Unitário) + ListaItensNota(item).ValIpi + ListaItensNota(item).ValorIcmsSubst, "###,##0.00")
                    End If
                    ' The product is looked up by the item's code. Its NCM, unit, barcode,
                    ' reference, complement and memo feed the [Produto] section.
                    Produto = Oprodutos.ConsultarProdutoPorCódigo(ListaItensNota(item).Código)
                    ' A missing product or a blank NCM leaves the function at once. The text built
                    ' so far is discarded and no file is written.
                    If Produto Is Nothing Then
                        MsgBox("Produto Não Encontrado: " & ListaItensNota(item).Código & " " & Err.Description & ", Operação Cancelada.")
                        Exit Function
                    Else
                        If Trim(Produto.NCM) = "" Then
                            MsgBox("Produto Não Possui NCM Cadastrado: " & ListaItensNota(item).Código & " , Operação Cancelada.")
                            Exit Function
                        End If
                    End If
                    ' ide_tpEmis and ide_finNFe are reset on each item. [Identificacao] is already
                    ' in the text, so these assignments do not change the file.
                    ICMS_Qtrib = 0
                    ide_tpEmis = 1
                    ide_finNFe = 1
                    ' sit_tributaria now holds the item's Sittributária, whose first character
                    ' becomes orig in [ICMSnnn].
                    sit_tributaria = ListaItensNota(item).Sittributária
                    Prod_CFOP = ListaItensNota(item).Cfop
                    ws_Stribipi = "1"
                    ' Both flags follow the same Produtos/pis key that is read again to gate the
                    ' PIS and COFINS block below, so inside that block they hold "S".
                    If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                        ws_RegistraPis = "S"
                        ws_RegistraCofins = "S"
                    Else
                        ws_RegistraPis = "N"
                        ws_RegistraCofins = "N"
                    End If
                    If UCase(Fu_le_Meuini("Produtos", "Servico", 3)) = "S" Then
                        Prod_CFOP = ListaItensNota(item).Cfop
                    End If
                    ' With ImprimirReferencia = S, the product reference is sent as cProd, falling
                    ' back to the stock code when the reference is blank. Otherwise the stock code
                    ' is used.
                    If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirReferencia", 3)) = "S" Then
                        If Trim(Produto.estoque_referência) = "" Then
                            ws_ProdCod = Trim(Produto.estoque_codigo)
                        Else
                            ws_ProdCod = Trim(Produto.estoque_referência)
                        End If
                    Else
                        ws_ProdCod = Trim(Produto.estoque_codigo)
                    End If
                    ' With ImprimirBarras = N the EAN is left empty, except that codes starting
                    ' with 788 or 200 are sent as "SEM GTIN".
                    If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirBarras", 3)) = "N" Then
                        ' With ImprimirBarras = N, cEAN and cEANTrib go out empty, except for
                        ' barcodes starting with 788 or 200.
                        ws_Prod_EAN = ""
                        Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                            Case "788", "200"
                                ws_Prod_EAN = "SEM GTIN"
                        End Select
                    Else
                        ' This starting value is always replaced below. A numeric code of 12 or
                        ' more characters that Ean13 accepts is sent as is; anything else becomes
                        ' "SEM GTIN". The prefix check runs last, so 788 and 200 codes end as "SEM
                        ' GTIN" even when valid.
                        ws_Prod_EAN = Trim(Produto.estoque_CodBarras) & " "
                        If IsNumeric(Produto.estoque_CodBarras) Then
                            If Len(Produto.estoque_CodBarras) >= 12 Then
                                If Ean13(Produto.estoque_CodBarras.Trim) Then
                                    ws_Prod_EAN = Trim(Produto.estoque_CodBarras)
                                Else
                                    ws_Prod_EAN = "SEM GTIN"
                                End If
                            Else
                                ws_Prod_EAN = "SEM GTIN"
                            End If
                        Else
                            ws_Prod_EAN = "SEM GTIN"
                        End If
                        Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                            Case "788", "200"
                                ws_Prod_EAN = "SEM GTIN"
                        End Select
                    End If
                    ' This runs after the reference/code choice, so a non-blank barcode takes
                    ' precedence when ImprimirBarrasNoProduto = S.
                    If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirBarrasNoProduto", 3)) = "S" And Produto.estoque_CodBarras.Trim <> "" Then
                        ws_ProdCod = Produto.estoque_CodBarras
                    End If
                    ' Setting cest = N clears CEST on both the product object and the item object.
                    ' The CEST key is then written empty, and the cleared value stays on those
                    ' objects after the export.
                    If UCase(Trim(Fu_le_Meuini("NotaFiscal", "cest", 3))) = "N" Then
                        Produto.cest = ""
                        ListaItensNota(item).CEST = ""
                    End If
                    ws_linha = ws_linha & "[Produto" & Format(item + 1, "000") & "]" & vbCrLf
                    ' cProd takes the chosen code as it stands. When ImprimirBarrasNoProduto
                    ' applies, that is the untrimmed barcode.
                    ws_linha = ws_linha & "cProd=" & ws_ProdCod & vbCrLf
                    ' infAdProd is written empty first. The complement and memo options further
                    ' down add more infAdProd keys to the same section.
                    ws_linha = ws_linha & "infAdProd =" & vbCrLf
                    ' cEAN and cEANTrib always carry the same value.
                    ws_linha = ws_linha & "cEAN=" & ws_Prod_EAN & vbCrLf
                    ws_linha = ws_linha & "cEANTrib=" & ws_Prod_EAN & vbCrLf
                    ' The item's own description is used rather than the product record's, with
                    ' accents replaced and trimmed. ws_Descrição is declared without a value, so
                    ' nothing is appended to it.
                    ws_linha = ws_linha & "xProd=" & Trim(SubstituiAcentos(ListaItensNota(item).Descrição)) & ws_Descrição & vbCrLf
                    ' Any NCM that is not exactly 8 characters is replaced by Caixa/NcmPadrao.
                    If Produto.NCM.Trim().Length <> 8 Then
                        ws_linha = ws_linha & "NCM =" & Fu_le_Meuini("Caixa", "NcmPadrao", 10).Trim & vbCrLf
                    Else
                        ' The length test trims the NCM, but this line writes Produto.NCM
                        ' untrimmed. A stored value of 8 digits plus spaces therefore passes the
                        ' check and goes out with the spaces.
                        ws_linha = ws_linha & "NCM =" & Produto.NCM & vbCrLf
                    End If
                    ' CEST comes from the item, so the product's own cest is not written even when
                    ' it is set.
                    ws_linha = ws_linha & "CEST =" & ListaItensNota(item).CEST & vbCrLf
                    ws_linha = ws_linha & "EXTIPI=" & vbCrLf
                    ws_linha = ws_linha & "CFOP=" & Prod_CFOP & vbCrLf
                    ' A blank unit is sent as UN; otherwise at most the first 6 characters are
                    ' sent.
                    If Produto.estoque_unidade.Trim = "" Then
                        ws_linha = ws_linha & "uCom =UN" & vbCrLf
                    Else
                        ws_linha = ws_linha & "uCom =" & Mid(Produto.estoque_unidade, 1, 6) & vbCrLf
                    End If
                    ' Quantity, unit price and total use four decimals. vProd takes the item's
                    ' stored Total rather than quantity × price. For example, 2.5 units at 3.2
                    ' with Total 8 give 2.5000, 3.2000 and 8.0000 before TrocaPontoVirgula.
                    ws_linha = ws_linha & "qCom=" & TrocaPontoVirgula(Format(ListaItensNota(item).Qtde, "0.0000")) & vbCrLf
                    ws_linha = ws_linha & "vUnCom=" & TrocaPontoVirgula(Format(ListaItensNota(item).Unitário, "0.0000")) & vbCrLf
                    ws_linha = ws_linha & "vProd=" & TrocaPontoVirgula(Format(ListaItensNota(item).Total, "0.0000")) & vbCrLf
                    ' uTrib mirrors uCom with the same UN default and 6-character cut. A foreign
                    ' sale forces KG, while qTrib stays the commercial quantity.
                    If idDest = "3" Then
                        ws_linha = ws_linha & "uTrib =KG" & vbCrLf
                    Else
                        If Produto.estoque_unidade.Trim = "" Then
                            ws_linha = ws_linha & "uTrib =UN" & vbCrLf
                        Else
                            ws_linha = ws_linha & "uTrib =" & Mid(Produto.estoque_unidade, 1, 6) & vbCrLf
                        End If
                    End If
                    ' indRegra is written as A for every item.
                    ws_linha = ws_linha & "indRegra = A" & vbCrLf
                    ws_linha = ws_linha & "qTrib=" & TrocaPontoVirgula(Format(ListaItensNota(item).Qtde, "0.0000")) & vbCrLf
                    ws_linha = ws_linha & "vUnTrib=" & TrocaPontoVirgula(Format(ListaItensNota(item).Unitário, "0.0000")) & vbCrLf
                    ' vDesc is the item's own discount with four decimals. It is separate from the
                    ' invoice-level discount written in [total].
                    ws_linha = ws_linha & "vDesc=" & TrocaPontoVirgula(Format(ListaItensNota(item).desconto, "0.0000")) & vbCrLf
                    ' vFrete and vOutro are written with the Decimal's default text, so the
                    ' decimal separator follows the current culture.
                    ws_linha = ws_linha & "vFrete=" & ws_RateioFrete & vbCrLf
                    ' Both vSeguro and vSeg are written as 0 for every item.
                    ws_linha = ws_linha & "vSeguro=" & 0 & vbCrLf
                    ws_linha = ws_linha & "vSeg=" & 0 & vbCrLf
                    ws_linha = ws_linha & "vOutro=" & ws_RateioDespesas & vbCrLf
                    ' indTot=1 is written for every item.
                    ws_linha = ws_linha & "indTot=1" & vbCrLf
                    ' xPed and nitemPed take the item's purchase-order fields as stored, and are
                    ' empty when those are empty.
                    ws_linha = ws_linha & "xPed=" & ListaItensNota(item).PedidoCompra & vbCrLf
                    ws_linha = ws_linha & "nitemPed=" & ListaItensNota(item).ItemCompra & vbCrLf
                    ws_linha = ws_linha & "nFCI=" & vbCrLf
                    ws_linha = ws_linha & "nRECOPI=" & vbCrLf
                    ' Only the SQL backend passes the IPI-return values through TrocaPontoVirgula.
                    If TipoBcoDados = "SQL" Then
                        ws_linha = ws_linha & "pDevol=" & TrocaPontoVirgula(Format(ListaItensNota(item).pIPIDevolvido, "0.0000")) & vbCrLf
                        ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(ListaItensNota(item).vIPIDevolvido, "0.0000")) & vbCrLf
                    Else
                        ' Any other backend writes the four-decimal text unchanged, so its
                        ' separator follows the current culture.
                        ws_linha = ws_linha & "pDevol=" & Format(ListaItensNota(item).pIPIDevolvido, "0.0000") & vbCrLf
                        ws_linha = ws_linha & "vIPIDevol=" & Format(ListaItensNota(item).vIPIDevolvido, "0.0000") & vbCrLf
                    End If
                    If Fu_le_Meuini("NotaFiscal", "ImprimirComplementoProduto", 3).ToUpper = "S" Then
                        ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_descrição2.Trim)) & vbCrLf
                    End If
                    ' With both flags set, the section holds three infAdProd keys: the empty one,
                    ' the complement and the memo.
                    If Fu_le_Meuini("NotaFiscal", "ImprimirObsProduto", 3).ToUpper = "S" Then
                        ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_memo.Trim)) & vbCrLf
                    End If
                    ' Every item adds quantity * unit price plus ST, whatever its quantity.
                    ws_totalCalculado = ws_totalCalculado + (ListaItensNota(item).Qtde * ListaItensNota(item).Unitário) + Format(ListaItensNota(item).ValorIcmsSubst, "###,##0.00")
                    If Trim(ws_Stribipi) = "0" Then
                        ws_totalNotaDireto = ws_totalNotaDireto + (ListaItensNota(item).Qtde * ListaItensNota(item).Unitário)
                    End If
                    ' vTotTrib is the item's stored Imposto with two decimals, trimmed.
                    ws_linha = ws_linha & "vTotTrib=" & TrocaPontoVirgula(Trim(Format(ListaItensNota(item).Imposto, "0.00"))) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    If Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
                        ' FormatNumber rounds the RPA key to two places and returns text that is
                        ' converted back on assignment. For example, a key of 1.5 gives 1.50. The
                        ' key is re-read for every item.
                        ws_Rpa = FormatNumber(Fu_le_Meuini("NotaFiscal", "RPA", 5), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    End If
                    ' Characters 2 to 4 of Sittributária carry the Simples Nacional code and
                    ' character 1 the origin. For example, "0101" means origin 0 and code 101. In
                    ' case 101 the credit is (Total + freight share) * RPA / 100, rounded to 2
                    ' places. For example, (100 + 10) * 1.5 / 100 = 1.65. That value goes into
                    ' ws_TotalCredICMSSN and ws_vCredICMSSN. Setting PermitirICMS = S skips the
                    ' credit.
                    Select Case Mid(ListaItensNota(item).Sittributária, 2, 3)
                        Case "101"
                            If Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper = "S" Then Exit Select
                            If Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
                                ws_vCredICMSSN = FormatNumber(((ListaItensNota(item).Total + ws_RateioFrete) * ws_Rpa) / 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                ws_TotalCredICMSSN = ws_TotalCredICMSSN + ws_vCredICMSSN
                                ws_BaseCredICMSSN = ws_BaseCredICMSSN + ListaItensNota(item).Total + ws_RateioFrete
                            Else
                                ' The message appears for each code-101 item and the export
                                ' continues; that item adds no credit and no base.
                                MsgBox("Percentual de Aproveitamento de ICMS Inválido, Verificar RPA.", MsgBoxStyle.Critical)
                            End If
                        ' Codes 102, 500 and 900 add no credit and no base here. Codes not listed
                        ' are passed over by the Select.
                        Case "102"
                        Case "201"
                            If Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper = "S" Then Exit Select
                            ' Code 201 computes the credit without checking the RPA key, so with
                            ' RPA blank ws_Rpa is 0 and so is the credit. For example, a Total of
                            ' 200 with 20 of freight share at 2% gives (220 × 2) / 100 = 4.40.
                            ' Unlike 101, this credit is not written as vCredICMSSN.
                            ws_vCredICMSSN = FormatNumber(((ListaItensNota(item).Total + ws_RateioFrete) * ws_Rpa) / 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                            ws_TotalCredICMSSN = ws_TotalCredICMSSN + ws_vCredICMSSN
                            ws_BaseCredICMSSN = ws_BaseCredICMSSN + ListaItensNota(item).Total + ws_RateioFrete
                            ' ws_totalCalculado is rounded to two places as it takes the item's ST
                            ' value.
                            ws_totalCalculado = FormatNumber(ws_totalCalculado + ListaItensNota(item).ValorIcmsSubst, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                        Case "202"
                            ws_BaseIcmsOpPropria = ws_BaseIcmsOpPropria + ListaItensNota(item).ValorIcmsSubst
                        Case "203"
                            ws_BaseIcmsOpPropria = ws_BaseIcmsOpPropria + ListaItensNota(item).BaseIcmsSubst
                            ws_totalCalculado = FormatNumber(ws_totalCalculado + ListaItensNota(item).ValorIcmsSubst, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                        Case "500"
                        Case "900"
                    End Select
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[ICMS" & Format(item + 1, "000") & "]" & vbCrLf
                    ws_linha = ws_linha & "orig =" & Mid(sit_tributaria, 1, 1) & vbCrLf
                    ' CRT 2 and 3 take a two-character CST from positions 2–3 of Sittributária.
                    ' Any other regime takes a three-character CSOSN from positions 2–4. For
                    ' example, "0101" gives CST "10" or CSOSN "101".
                    If Empresa.Regime = "3" Then
                        ' For a foreign destination, the code ignores Sittributária and sends CST
                        ' 41 or CSOSN 300.
                        If idDest = "3" Then
                            ws_linha = ws_linha & "CST=41" & vbCrLf
                        Else
                            ws_linha = ws_linha & "CST=" & Mid(ListaItensNota(item).Sittributária, 2, 2) & vbCrLf
                        End If
                    ElseIf Empresa.Regime = "2" Then
                        If idDest = "3" Then
                            ws_linha = ws_linha & "CST=41" & vbCrLf
                        Else
                            ws_linha = ws_linha & "CST=" & Mid(ListaItensNota(item).Sittributária, 2, 2) & vbCrLf
                        End If
                    Else
                        If idDest = "3" Then
                            ws_linha = ws_linha & "CSOSN =300" & vbCrLf
                        Else
                            ws_linha = ws_linha & "CSOSN =" & Mid(ListaItensNota(item).Sittributária, 2, 3) & vbCrLf
                        End If
                    End If
                    ' modBC is always 5. pRedBC is the item's base-reduction percentage with two
                    ' decimals.
                    ws_linha = ws_linha & "modBC=5" & vbCrLf
                    ws_linha = ws_linha & "pRedBC=" & TrocaPontoVirgula(Format(ListaItensNota(item).PercRedBaseIcms, "0.00")) & vbCrLf
                    ' The reduced-base message is set only for customers whose registration is not
                    ' ISENTO. ws_ObsIcmsRed is not cleared in this function.
                    If ListaItensNota(item).PercRedBaseIcms > 0 Then
                        If Cliente.Rg_inscr.ToUpper.Trim <> "ISENTO" Then
                            ws_ObsIcmsRed = Trim(Fu_le_Meuini("NotaFiscal", "MensagIcmsReduzido", 200))
                        End If
                    End If
                    ' The ICMS base, rate and value are filled only when the item's ValIcms is
                    ' positive; otherwise all three are zero. pICMS goes through FormatNumber
                    ' without TrocaPontoVirgula, so its separators follow the current culture.
                    If ListaItensNota(item).ValIcms > 0 Then
                        ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(ListaItensNota(item).BaseIcms, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "pICMS=" & FormatNumber(ListaItensNota(item).PercIcms, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(ListaItensNota(item).ValIcms, "0.00")) & vbCrLf
                    Else
                        ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "pICMS=" & FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                    End If
                    ' modBCST 4 is the value-added margin method. It and the state's internal rate
                    ' are written only when the item has a positive ST value.
                    If ListaItensNota(item).ValorIcmsSubst > 0 Then
                        ws_linha = ws_linha & "modBCST=4" & vbCrLf
                    Else
                        ws_linha = ws_linha & "modBCST=" & vbCrLf
                    End If
                    ' pMVAST and vBCST are written from the item's margin and ST base whatever
                    ' ValorIcmsSubst holds.
                    ws_linha = ws_linha & "pMVAST=" & TrocaPontoVirgula(Format(ListaItensNota(item).MargemIcmsSubst, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "pRedBCST=" & vbCrLf
                    ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(ListaItensNota(item).BaseIcmsSubst, "0.00")) & vbCrLf
                    If ListaItensNota(item).ValorIcmsSubst > 0 Then
                        ' The ST rate is the internal rate of the state found from the invoice
                        ' before the loop, so one rate serves every item.
                        ws_linha = ws_linha & "pICMSST=" & TrocaPontoVirgula(Format(Estado.AliqInterna, "0.00")) & vbCrLf
                    Else
                        ws_linha = ws_linha & "pICMSST=0.00" & vbCrLf
                    End If
                    ws_linha = ws_linha & "vICMSST=" & TrocaPontoVirgula(Format(ListaItensNota(item).ValorIcmsSubst, "0.00")) & vbCrLf
                    ' UFST, pBCOp, pST, vICMSSubstituto and motDesICMS are always written empty.
                    ws_linha = ws_linha & "UFST=" & vbCrLf
                    ws_linha = ws_linha & "pBCOp=" & vbCrLf
                    ws_linha = ws_linha & "pST=" & vbCrLf
                    ws_linha = ws_linha & "vICMSSubstituto=" & vbCrLf
                    ws_linha = ws_linha & "motDesICMS=" & vbCrLf
                    ws_linha = ws_linha & "vBCSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(item).vBCFCPSTRet, "0.00")) & vbCrLf
                    ' The FCP-ST fields come straight from the item with two decimals.
                    ws_linha = ws_linha & "vBCFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(item).vBCFCPST, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "pFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(item).pFCPST, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(item).vFCPST, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vBCFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(item).vBCFCPSTRet, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(item).vFCPSTRet, "0.00")) & vbCrLf
                    If Empresa.Regime = "3" Then
                        ' Regime 3 leaves both credit keys empty.
                        ws_linha = ws_linha & "pCredSN=" & vbCrLf
                        ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
                    Else
                        ' pCredSN is the RPA percentage and vCredICMSSN is whatever ws_vCredICMSSN
                        ' holds at this point. It is written only for code 101 and only when the
                        ' company regime is not 3.
                        If Mid(ListaItensNota(item).Sittributária, 2, 3) = "101" Then
                            ws_linha = ws_linha & "pCredSN=" & ws_Rpa & vbCrLf
                            ws_linha = ws_linha & "vCredICMSSN=" & ws_vCredICMSSN & vbCrLf
                        Else
                            ws_linha = ws_linha & "pCredSN=" & vbCrLf
                            ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
                        End If
                    End If
                    ' The destination ST, desoneration and operation keys are always empty, and a
                    ' blank line closes [ICMSnnn].
                    ws_linha = ws_linha & "vBCSTDest=" & vbCrLf
                    ws_linha = ws_linha & "vICMSSTDest=" & vbCrLf
                    ws_linha = ws_linha & "vICMSDeson=" & vbCrLf
                    ws_linha = ws_linha & "vICMSOp=" & vbCrLf
                    ws_linha = ws_linha & vbCrLf

                    ' Per-item FCP is written only for an RJ issuer selling within the same state.
                    ' The comparison is exact: Endereço.Estado is neither trimmed nor upper-cased.
                    If Empresa.Estado.Trim.ToUpper = "RJ" Then
                        If Endereço.Estado = Empresa.Estado.Trim Then
                            ' pFCP is the state's FCP rate with two decimals, and vFCP is the
                            ' item's vFCPUFDest.
                            ws_linha = ws_linha & "pFCP=" & FormatNumber(Estado.FCP, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                            ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(ListaItensNota(item).vFCPUFDest, "0.00")) & vbCrLf
                        End If
                    End If
                    ws_linha = ws_linha & vbCrLf
                    ' The IPI section is written unless ImprimirIPI is exactly N after trimming; a
                    ' blank key still writes it.
                    If Fu_le_Meuini("NotaFiscal", "ImprimirIPI", 3).Trim.ToUpper <> "N" Then
                        ws_linha = ws_linha & "[IPI" & Format(item + 1, "000") & "]" & vbCrLf
                        ' [IPInnn] takes its CST from the item's SitTribIpi and uses cEnq 999.
                        ' clEnq, producer CNPJ and seal fields are left empty. Base, rate and
                        ' value come from the item.
                        ws_linha = ws_linha & "CST = " & ListaItensNota(item).SitTribIpi & vbCrLf
                        ws_linha = ws_linha & "clEnq =" & vbCrLf
                        ws_linha = ws_linha & "CNPJProd =" & vbCrLf
                        ws_linha = ws_linha & "cSelo =" & vbCrLf
                        ws_linha = ws_linha & "qSelo =" & vbCrLf
                        ws_linha = ws_linha & "cEnq =999" & vbCrLf
                        ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(item).BaseIpi, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "qUnid =" & vbCrLf
                        ws_linha = ws_linha & "vUnid =" & vbCrLf
                        ' pIPI uses FormatNumber, while vBC and vIPI go through TrocaPontoVirgula.
                        ws_linha = ws_linha & "pIPI =" & FormatNumber(ListaItensNota(item).PerIpi, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vIPI = " & TrocaPontoVirgula(Format(ListaItensNota(item).ValIpi, "0.00")) & vbCrLf
                        ws_linha = ws_linha & vbCrLf
                    End If

                    ' The PIS rate comes from NotaFiscal/pis, not from the Produtos/pis key that
                    ' switches the block on. A blank rate shows a message and skips this item's
                    ' PIS section, but the blank separator line is still added.
                    If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                        If ws_RegistraPis = "S" Then
                            ws_Aliq_Pis = Trim(Fu_le_Meuini("NotaFiscal", "pis", 10))
                            If ws_Aliq_Pis.Trim = "" Then
                                MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                                ws_Aliq_Pis = 0
                            Else
                                ' val_pis is computed here, but the file and the running total use
                                ' the item's stored ValPis.
                                val_pis = FormatNumber((ListaItensNota(item).Total * ws_Aliq_Pis) / 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                ws_aRecolherPis = ws_aRecolherPis + ListaItensNota(item).ValPis
                                ws_linha = ws_linha & "[PIS" & Format(item + 1, "000") & "]" & vbCrLf
                                ' The PIS CST comes from the item's CSTPis.
                                ws_linha = ws_linha & "CST =" & ListaItensNota(item).CSTPis & vbCrLf
                                ' Items whose ValPis is zero still get a [PISnnn] section, with
                                ' zero base, rate and value.
                                If ListaItensNota(item).ValPis > 0 Then
                                    ' PIS base rules: RetirarIcmsPisCofins = S subtracts the item
                                    ' ICMS, and CobrarFreteNoPis = S adds the freight share.
                                    ' Discount is always subtracted. For example, with Total 100,
                                    ' freight 10, discount 5 and ICMS 18: both flags give 87.00,
                                    ' freight only gives 105.00, ICMS only gives 77.00, and
                                    ' neither gives 95.00.
                                    If Fu_le_Meuini("Caixa", "RetirarIcmsPisCofins", 3).Trim.ToUpper = "S" Then
                                        If Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper = "S" Then
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((ListaItensNota(item).Total + ListaItensNota(item).RateioFrete) - ListaItensNota(item).desconto - ListaItensNota(item).ValIcms, "0.00")) & vbCrLf
                                        Else
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(item).Total - ListaItensNota(item).desconto - ListaItensNota(item).ValIcms, "0.00")) & vbCrLf
                                        End If
                                    Else
                                        If Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper = "S" Then
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((ListaItensNota(item).Total + ListaItensNota(item).RateioFrete) - ListaItensNota(item).desconto, "0.00")) & vbCrLf
                                        Else
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(item).Total - ListaItensNota(item).desconto, "0.00")) & vbCrLf
                                        End If
                                    End If
                                    ' pPIS is the trimmed configuration text as typed, while
                                    ' pCOFINS goes through FormatNumber. For example, a key of
                                    ' 0.65 gives pPIS=0.65 as typed, but pCOFINS in the culture's
                                    ' two-decimal form.
                                    ws_linha = ws_linha & "pPIS =" & ws_Aliq_Pis & vbCrLf
                                    ws_linha = ws_linha & "qBCProd =" & vbCrLf
                                    ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                                    ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format(ListaItensNota(item).ValPis, "0.00")) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                                    ws_linha = ws_linha & "pPIS =" & FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                                    ws_linha = ws_linha & "qBCProd =" & vbCrLf
                                    ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                                    ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                                End If
                            End If
                            ws_linha = ws_linha & vbCrLf
                        Else
                            ws_Aliq_Pis = 0
                            ws_aRecolherPis = 0
                        End If
                        If ws_RegistraCofins = "S" Then
                            ' The COFINS rate comes from NotaFiscal/cofins, under the same
                            ' Produtos/pis gate as PIS. The Produtos/cofins key read earlier only
                            ' fills PercCofins.
                            ws_Aliq_Cofins = Trim(Fu_le_Meuini("NotaFiscal", "cofins", 10))
                            If ws_Aliq_Cofins.Trim = "" Then
                                MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                                ' A blank COFINS rate shows the same PIS/Cofins message, so blank
                                ' PIS and COFINS rates each raise it once per item.
                                ws_Aliq_Cofins = 0
                            Else
                                val_cofins = FormatNumber((ListaItensNota(item).Total * ws_Aliq_Cofins) / 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                ' ws_aRecolherCofins collects the item's stored ValCofins.
                                ' val_cofins is computed but not written.
                                ws_aRecolherCofins = ws_aRecolherCofins + ListaItensNota(item).ValCofins
                                ws_linha = ws_linha & "[COFINS" & Format(item + 1, "000") & "]" & vbCrLf
                                ws_linha = ws_linha & "CST =" & ListaItensNota(item).CSTCofins & vbCrLf
                                If ListaItensNota(item).ValCofins > 0 Then
                                    ' COFINS uses the same base rules and the same two flags as
                                    ' PIS above.
                                    If Fu_le_Meuini("Caixa", "RetirarIcmsPisCofins", 3).Trim.ToUpper = "S" Then
                                        If Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper = "S" Then
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((ListaItensNota(item).Total + ListaItensNota(item).RateioFrete) - ListaItensNota(item).desconto - ListaItensNota(item).ValIcms, "0.00")) & vbCrLf
                                        Else
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(item).Total - ListaItensNota(item).desconto - ListaItensNota(item).ValIcms, "0.00")) & vbCrLf
                                        End If
                                    Else
                                        If Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper = "S" Then
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((ListaItensNota(item).Total + ListaItensNota(item).RateioFrete) - ListaItensNota(item).desconto, "0.00")) & vbCrLf
                                        Else
                                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(item).Total - ListaItensNota(item).desconto, "0.00")) & vbCrLf
                                        End If
                                    End If
                                    ' pCOFINS and vCOFINS use FormatNumber, so unlike vBC they
                                    ' carry the culture's group and decimal separators. For
                                    ' example, 1234.5 appears as 1.234,50 under pt-BR.
                                    ws_linha = ws_linha & "pCOFINS =" & FormatNumber(ws_Aliq_Cofins, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                                    ws_linha = ws_linha & "qBCProd =" & vbCrLf
                                    ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                                    ws_linha = ws_linha & "vCOFINS =" & FormatNumber(ListaItensNota(item).ValCofins, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                                    ws_linha = ws_linha & "pCOFINS =" & FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                                    ws_linha = ws_linha & "qBCProd =" & vbCrLf
                                    ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                                    ws_linha = ws_linha & "vCOFINS =" & FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                                End If
                            End If
                            ws_linha = ws_linha & vbCrLf
                        Else
                            ws_Aliq_Cofins = 0
                            ws_aRecolherCofins = 0
                        End If
                    End If


                    ' ReformaTributaria = S adds IBS/CBS groups with fixed CST 000 and cClassTrib
                    ' 000001, using the item total as base. vIBS in gIBSCBS repeats the UF
                    ' portion.
                    If Fu_le_Meuini("Produtos", "ReformaTributaria", 3).Trim.ToUpper = "S" Then
                        ws_linha = ws_linha & "[IBSCBS" & Format(item + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "CST= 000" & vbCrLf
                        ws_linha = ws_linha & "cClassTrib =000001" & vbCrLf
                        ws_linha = ws_linha & vbCrLf
                        ws_linha = ws_linha & "[gIBSCBS" & Format(item + 1, "000") & "]" & vbCrLf
                        ' The IBS/CBS base is the item Total with no discount or freight
                        ' adjustment. Rates and values come from the item's IBSUF, IBSMun and CBS
                        ' fields through FormatNumber.
                        ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(ListaItensNota(item).Total, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "vIBS=" & FormatNumber(ListaItensNota(item).IBSUF_vIBSUF, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & vbCrLf
                        ws_linha = ws_linha & "[gIBSUF" & Format(item + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "pIBSUF=" & FormatNumber(ListaItensNota(item).IBSUF_pIBSUF, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vIBSUF=" & FormatNumber(ListaItensNota(item).IBSUF_vIBSUF, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ' Deferral, return, reduction and effective-rate fields are written as 0
                        ' in each of the UF, municipal and CBS groups.
                        ws_linha = ws_linha & "pDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                        ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                        ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                        ws_linha = ws_linha & vbCrLf

                        ws_linha = ws_linha & "[gIBSMun" & Format(item + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "pIBSMun=" & FormatNumber(ListaItensNota(item).IBSMun_pIBSMun, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vIBSMun=" & FormatNumber(ListaItensNota(item).IBSMun_vIBSMun, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "pDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                        ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                        ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                        ws_linha = ws_linha & vbCrLf

                        ws_linha = ws_linha & "[gCBS" & Format(item + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "pCBS=" & FormatNumber(ListaItensNota(item).CBS_pCBS, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "vCBS=" & FormatNumber(ListaItensNota(item).CBS_vCBS, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & vbCrLf
                        ws_linha = ws_linha & "pDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDif=0" & vbCrLf
                        ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                        ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                        ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                        ws_linha = ws_linha & vbCrLf

                    End If

                Next
                ' Totals are taken from Fatura, not summed from the items written above. The
                ' exceptions are vPIS and vCOFINS, which are the sums of the items' ValPis and
                ' ValCofins collected in the loop.
                ws_linha = ws_linha & "[total]" & vbCrLf
                ' The invoice ICMS base and value are written only when ValorIcms is positive;
                ' otherwise both are zero.
                If Fatura.ValorIcms > 0 Then
                    ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(Fatura.BaseIcms, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(Fatura.ValorIcms, "0.00")) & vbCrLf
                Else
                    ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                End If
                ' vICMSDeson, vSeg and vII are fixed at zero.
                ws_linha = ws_linha & "vICMSDeson=" & Format(0, "0.00") & vbCrLf
                ' vBCST and vST are the invoice's ST base and value.
                ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vST=" & TrocaPontoVirgula(Format(Fatura.IcmSubst, "0.00")) & vbCrLf
                ' ws_totalNotaDireto only grows when ws_Stribipi is "0", and the loop always sets
                ' it to "1". ws_ImpostoFederal is never assigned here. So vProd comes out as
                ' Fatura.TotalProdutos.
                ws_linha = ws_linha & "vProd=" & Format((Fatura.TotalProdutos + ws_ImpostoFederal) - ws_totalNotaDireto, "0.00") & vbCrLf
                ' Freight, discount, IPI and returned IPI are the invoice's own values.
                ws_linha = ws_linha & "vFrete=" & TrocaPontoVirgula(Format(Fatura.Frete, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vSeg=" & Format(0, "0.00") & vbCrLf
                ws_linha = ws_linha & "vDesc=" & TrocaPontoVirgula(Format(Fatura.Desconto, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vII=0" & vbCrLf
                ws_linha = ws_linha & "vIPI=" & TrocaPontoVirgula(Format(Fatura.ValorIpi, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(Fatura.vIPIDevolvido, "0.00")) & vbCrLf
                ' vPIS, vCOFINS, vOutro and the FCP-ST totals skip TrocaPontoVirgula, so their
                ' decimal separator follows the current culture.
                ws_linha = ws_linha & "vPIS=" & Format(ws_aRecolherPis, "0.00") & vbCrLf
                ws_linha = ws_linha & "vCOFINS=" & Format(ws_aRecolherCofins, "0.00") & vbCrLf
                ws_linha = ws_linha & "vOutro=" & Format(Fatura.Despesa, "0.00") & vbCrLf
                ws_linha = ws_linha & "vFCPST=" & Format(Fatura.vFCPST, "0.00") & vbCrLf
                ws_linha = ws_linha & "vFCPSTRet=" & Format(Fatura.vFCPSTRet, "0.00") & vbCrLf
                ws_linha = ws_linha & "vNF=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf
                ' vTotTrib is the invoice's stored total, trimmed, without TrocaPontoVirgula.
                ws_linha = ws_linha & "vTotTrib=" & Trim(Format(Fatura.vTotTrib, "0.00")) & vbCrLf
                ' ZerarCest = S forces the destination FCP and origin ICMS totals to zero, ahead
                ' of the destination checks.
                If UCase(Trim(Fu_le_Meuini("NotaFiscal", "ZerarCest", 20))) = "S" Then
                    ws_linha = ws_linha & "vFCPUFDest=0" & vbCrLf
                    ws_linha = ws_linha & "vICMSUFRemet=0" & vbCrLf
                    ws_linha = ws_linha & "ValorProduto=" & Format((Fatura.TotalProdutos + ws_ImpostoFederal) - ws_totalNotaDireto, "0.00") & vbCrLf
                    ws_linha = ws_linha & "ValorNota=" & Format(Fatura.TotalNota, "0.00") & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                ElseIf idDest = "3" Then
                    ws_linha = ws_linha & "ValorProduto=" & Format((Fatura.TotalProdutos + ws_ImpostoFederal) - ws_totalNotaDireto, "0.00") & vbCrLf
                    ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                Else
                    ' An RJ issuer selling within RJ gets vFCP only. Every other case gets the
                    ' interstate destination/origin split fields.
                    If Empresa.Estado.Trim.ToUpper = "RJ" Then
                        If Endereço.Estado = Empresa.Estado.Trim Then
                            ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                        Else
                            ' vBCFCPUFDest takes the invoice's ST base. The other three fields
                            ' take the invoice's destination FCP, destination ICMS and origin
                            ' ICMS.
                            ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                            ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                            ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                            ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
                        End If
                    Else
                        ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
                    End If
                    ' ValorProduto repeats the vProd formula, so the two always match.
                    ws_linha = ws_linha & "ValorProduto=" & Format((Fatura.TotalProdutos + ws_ImpostoFederal) - ws_totalNotaDireto, "0.00") & vbCrLf
                    ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                End If
                ' The reform totals come from the invoice. vIBSUF repeats IBS_vIBS while vIBSMun
                ' is fixed at 0, so all of the IBS falls in the UF group. For example, IBS_vIBS of
                ' 12.00 gives vIBS=12.00 and vIBSUF=12.00.
                If Fu_le_Meuini("Produtos", "ReformaTributaria", 3).Trim.ToUpper = "S" Then
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[ISTot]" & vbCrLf
                    ws_linha = ws_linha & "vIS=0" & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[IBSCBSTot]" & vbCrLf
                    ws_linha = ws_linha & "vBCIBSCBS=" & TrocaPontoVirgula(Format(Fatura.IBSCBS_vBCIBSCBS, "0.00")) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[gIBS]" & vbCrLf
                    ws_linha = ws_linha & "vIBS=" & TrocaPontoVirgula(Format(Fatura.IBS_vIBS, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vCredPres=0" & vbCrLf
                    ws_linha = ws_linha & "vCredPresCondSus=0" & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[gIBSUFTot]" & vbCrLf
                    ws_linha = ws_linha & "vDif=0" & vbCrLf
                    ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                    ws_linha = ws_linha & "vIBSUF=" & TrocaPontoVirgula(Format(Fatura.IBS_vIBS, "0.00")) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[gIBSMunTot]" & vbCrLf
                    ws_linha = ws_linha & "vDif=0" & vbCrLf
                    ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                    ws_linha = ws_linha & "vIBSMun=0" & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[gCBSTot]" & vbCrLf
                    ws_linha = ws_linha & "vDif=0" & vbCrLf
                    ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                    ws_linha = ws_linha & "vCBS=" & TrocaPontoVirgula(Format(Fatura.CBSTot_vCBS, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vCredPres=0" & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                End If
                ' [Transportador] writes modFrete 9 again, matching Identificacao.
                ws_linha = ws_linha & "[Transportador]" & vbCrLf
                ws_linha = ws_linha & "modFrete = 9" & vbCrLf
                ws_linha = ws_linha & vbCrLf
                ' ListadePedidos must hold at least one order; its first number selects the
                ' register entries. With no entries, payments are read from the grid of
                ' frmFormasPagtoDireto instead.
                caixax = Ocaixa.ConsultarcaixaPorDocumento(ListadePedidos(0).número)
                If caixax Is Nothing Then
                    ws_NumPag = 0
                    ' Cells(0) holds the payment name and Cells(1) its value. The grid is read as
                    ' it stands on the form when this runs.
                    For Each Row As DataGridViewRow In frmFormasPagtoDireto.dgvFormasPagto_Direto.Rows
                        Dim ws_colx As Integer = 0
                        ' Rows whose value cell reads "0,00" or "0" are skipped. PAG sections are
                        ' numbered only over the rows kept, so the numbering has no gaps.
                        If Row.Cells(1).Value <> "0,00" Then
                            If Row.Cells(1).Value <> "0" Then
                                ws_NumPag = ws_NumPag + 1
                                ws_colx = ws_colx + 1
                                ws_linha = ws_linha & "[PAG" & Format(ws_NumPag, "000") & "]" & vbCrLf
                                ' Names are matched exactly and with case. The [PAGnnn] header is
                                ' written before the match, so a name not in the list leaves a
                                ' section with no fields.
                                If Row.Cells(0).Value = "DINHEIRO" Then
                                    ws_linha = ws_linha & "tpag =01" & vbCrLf
                                    ' FormatNumber groups thousands by culture, and the Replace
                                    ' removes the "." separator. Under pt-BR, 1234.5 becomes
                                    ' "1.234,50" and then "1234,50".
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "CARTÃO CRÉDITO" Then
                                    ws_linha = ws_linha & "tpag =03" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & "indPag =1" & vbCrLf
                                    ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                    ws_linha = ws_linha & "cnpj=" & vbCrLf
                                    ws_linha = ws_linha & "tBand= " & vbCrLf
                                    ws_linha = ws_linha & "cAut= " & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "CARTÃO CRÉDITO Parc.Loja" Then
                                    ws_linha = ws_linha & "tpag =03" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & "indPag =1" & vbCrLf
                                    ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                    ws_linha = ws_linha & "cnpj=" & vbCrLf
                                    ws_linha = ws_linha & "tBand= " & vbCrLf
                                    ws_linha = ws_linha & "cAut= " & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "CARTÃO DÉBITO" Then
                                    ws_linha = ws_linha & "tpag =04" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & "indPag =1" & vbCrLf
                                    ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                    ws_linha = ws_linha & "cnpj=" & vbCrLf
                                    ws_linha = ws_linha & "tBand= " & vbCrLf
                                    ws_linha = ws_linha & "cAut= " & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "CHEQUE" Then
                                    ws_linha = ws_linha & "tpag =02" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "PIX" Then
                                    ws_linha = ws_linha & "tpag =20" & vbCrLf
                                    ws_linha = ws_linha & "vPag=" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "DEPOSITO" Then
                                    ws_linha = ws_linha & "tpag =16" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "TRANSFERÊNCIA" Then
                                    ws_linha = ws_linha & "tpag =18" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                ElseIf Row.Cells(0).Value = "OUTROS" Then
                                    ' OUTROS uses tpag 99 and adds a fixed xPag description.
                                    ws_linha = ws_linha & "tpag =99" & vbCrLf
                                    ws_linha = ws_linha & "vPag =" & FormatNumber(Row.Cells(1).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).Replace(".", "") & vbCrLf
                                    ws_linha = ws_linha & "xPag =CONTROLE INTERNO DA LOJA" & vbCrLf
                                    ws_linha = ws_linha & vbCrLf
                                End If
                            End If
                        End If
                    Next
                    ' The payment form is hidden once its rows have been read.
                    frmFormasPagtoDireto.Hide()
                    ws_linha = ws_linha & vbCrLf
                Else

                    ' The register path writes one [PAGnnn] per entry, numbered from 001, keeping
                    ' every entry whatever its value.
                    For ws_pag As Integer = 0 To caixax.Count - 1
                        ws_linha = ws_linha & "[PAG" & Format(ws_pag + 1, "000") & "]" & vbCrLf
                        ' The payment kind is compared in upper case. A kind not listed is sent as
                        ' tpag 01 with its value. For cards, tBand is the first two characters of
                        ' Credenciadora and cAut is the stored authorization.
                        Select Case caixax(ws_pag).Recebimento.ToUpper
                            Case "DINHEIRO"
                                ws_linha = ws_linha & "tpag =01" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case "CHEQUE"
                                ws_linha = ws_linha & "tpag =02" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case "CARTÃO", "CARTAO", "CARTÃO CRÉDITO"
                                ws_linha = ws_linha & "tpag =03" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                                ws_linha = ws_linha & "indPag =1" & vbCrLf
                                ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                ws_linha = ws_linha & "cnpj=" & vbCrLf
                                ws_linha = ws_linha & "tBand=" & Mid(caixax(ws_pag).Credenciadora, 1, 2) & vbCrLf
                                ws_linha = ws_linha & "cAut=" & caixax(ws_pag).Autorização & vbCrLf
                            Case "CARTÃO CRÉDITO PARC.LOJA"
                                ws_linha = ws_linha & "tpag =03" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                                ws_linha = ws_linha & "indPag =1" & vbCrLf
                                ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                ws_linha = ws_linha & "cnpj=" & vbCrLf
                                ws_linha = ws_linha & "tBand=" & Mid(caixax(ws_pag).Credenciadora, 1, 2) & vbCrLf
                                ws_linha = ws_linha & "cAut=" & caixax(ws_pag).Autorização & vbCrLf
                            Case "DÉBITO", "DEBITO", "CARTÃO DÉBITO"
                                ws_linha = ws_linha & "tpag =04" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                                ws_linha = ws_linha & "indPag =1" & vbCrLf
                                ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                                ws_linha = ws_linha & "cnpj=" & vbCrLf
                                ws_linha = ws_linha & "tBand=" & Mid(caixax(ws_pag).Credenciadora, 1, 2) & vbCrLf
                                ws_linha = ws_linha & "cAut=" & caixax(ws_pag).Autorização & vbCrLf
                            ' BOLETO uses tpag 15, deposit 16, PIX 20 and transfer 18, each with
                            ' only tpag and vPag.
                            Case "BOLETO"
                                ws_linha = ws_linha & "tpag =15" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case "DEPÓSITO", "DEPOSITO"
                                ws_linha = ws_linha & "tpag =16" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case "PIX"
                                ws_linha = ws_linha & "tpag =20" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case "TRANSFERÊNCIA", "TRANSFERENCIA"
                                ws_linha = ws_linha & "tpag =18" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                            Case Else
                                ws_linha = ws_linha & "tpag =01" & vbCrLf
                                ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax(ws_pag).valor, "0.00")) & vbCrLf
                        End Select
                        ws_linha = ws_linha & vbCrLf
                    Next
                End If
                ws_linha = ws_linha & vbCrLf
                ' The message shows the base and base * state rate / 100. For example, 200 at 18%
                ' gives 36.00. MensagemOperacaoPropria = N suppresses it.
                If Val(ws_BaseIcmsOpPropria) > 0 Then
                    If Trim(Fu_le_Meuini("notafiscal", "MensagemOperacaoPropria", 3)) = "N" Then
                    Else
                        If Val(ws_BaseIcmsOpPropria) > 0 Then
                            Obs = Obs & " Base de ICMS = R$ " & Format(ws_BaseIcmsOpPropria, "##0.00") & " "
                            ' The "##.00" pattern prints no digit before the decimal point for
                            ' values under 1. For example, a base of 5 at 4% shows the tax as .20,
                            ' while the base itself uses "##0.00" and shows 5.00.
                            Obs = Obs & " ICMS Op.Propria = R$ " & Format(((ws_BaseIcmsOpPropria * ICM_Aliq_ICM) / 100), "##.00")
                        End If
                    End If
                End If
                ' The SAT fixed message, up to 50 characters, is added after a space even when
                ' blank. infCpl trims Obs, so a trailing space from a blank message does not reach
                ' the file.
                Obs = Obs & " " & Fu_le_Meuini("SAT", "MensagemFixa", 50).Trim
                If ws_ObsImpostos <> "" Then
                    Obs = Obs & ws_ObsImpostos
                End If
                ' ws_ObsImpostos has already been appended to Obs, so clearing it puts that text
                ' in infCpl only. This leaves infAdFisco always empty.
                ws_ObsImpostos = ""
                ws_linha = ws_linha & "[DadosAdicionais]" & vbCrLf
                ws_linha = ws_linha & "infAdFisco=" & ws_ObsImpostos & vbCrLf
                ' This line has no line break of its own; the next line ends it. infCpl joins the
                ' fixed note message, " - ", Obs, the reduced-base message and the first order's
                ' observation.
                ws_linha = ws_linha & "infCpl=" & Trim(Fu_le_Meuini("Notafiscal", "MensagemFixa", 900)) & " - " & Trim(Obs) & " " & ws_ObsIcmsRed & " " & ListadePedidos(0).obs.Trim
                ws_linha = ws_linha & vbCrLf
                ' [Exporta] is written only for idDest 3, with the issuer's state as the exit UF
                ' and its city as the export and dispatch places.
                If idDest = "3" Then
                    ws_linha = ws_linha & "[Exporta]" & vbCrLf
                    ws_linha = ws_linha & "UFSaidaPais =" & SubstituiAcentos(Empresa.Estado) & vbCrLf
                    ws_linha = ws_linha & "xLocExporta =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
                    ws_linha = ws_linha & "xLocDespacho =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
                End If
                'Responsavel Técnico
                If Fu_le_Meuini("NotaFiscal", "ResponsavelTecnico", 3).Trim.ToUpper = "S" Then
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[infRespTec]" & vbCrLf
                    ws_linha = ws_linha & "cnpj=00000000000000" & vbCrLf
                    ws_linha = ws_linha & "xContato = Fulano" & vbCrLf
                    ws_linha = ws_linha & "email = suporte@empresa.example" & vbCrLf
                    ws_linha = ws_linha & "fone = 1100000000" & vbCrLf
                End If
                ' This runs after the text is complete, so the vNF already written keeps the
                ' original value. The replacement only changes the Fatura object held by the form.
                If Fatura.TotalNota = 0 Then
                    Fatura.TotalNota = Fatura.TotalProdutos
                End If
                ws_totalNotaItem = 0
                ws_ValorProduto = ws_ValorProduto + ws_TotalNotaCalculado
                ws_NumPag = ws_NumPag + 1
                ' The text is handed to LogSefaz.log under App_Path\NFE, so note 01000123 goes to
                ' NFE\01000123.txt. On failure a message is shown, and ws_erro is reset to 0
                ' either way.
                Try
                    Call LogSefaz.log(ws_linha, App_Path() & "\NFE\" & Trim(NúmeroDaNota) & ".txt")
                Catch ex As Exception
                    ' The message adds Err.Description, which here describes the exception just
                    ' caught.
                    MsgBox("Erro Gerando Arquivo Txt. " & Err.Description)
                Finally
                    ' ws_erro is a form field, reset whether the write succeeded or failed.
                    ws_erro = 0
                End Try
            End If
        End If
    End Function


#End Region

End Class
