' Builds the text description of a SAT fiscal coupon from the order in ListaDePedidos, hands it
' over as sat.ini, then drives emission and printing through a command file and a reply file.
' ListaDePedidos(0) is the order header (number, total, discount, customer, notes) and entries
' from 1 on are its lines. A first pass over the lines sums the discount lines into
' ws_DescontoTotal. A second pass spreads that total over the product lines while it writes the
' per-item product, ICMS, PIS and COFINS sections. Payments come from Caixax when it is set and
' otherwise from the direct-payment grid. After the emission reply is read, ws_ok and ws_chave
' decide whether the coupon is recorded, printed and copied; Empresa, Cliente, Endereço, Regras
' and the ws_ fields are shared with the rest of the form.
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.VisualBasic.FileIO


Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every exit path yields Nothing, since no return value is ever assigned. Callers see the
    ''' outcome only through shared state such as NomeArquivoSat, ws_ok and LInhaLog, and through
    ''' the files written. Pedido is used only for the log text and InserirRegistroSAT; the order
    ''' data itself is read from ListaDePedidos.
    ''' </summary>
    Public Function ImprimirSATACBR(ByVal Pedido As Integer, ByVal cpf As String)
        ' Val gives 0 for a blank or non-numeric code, so an unset company code falls back to
        ' company 1 before the lookup.
        If Val(CódigoDaEmpresa) = 0 Then CódigoDaEmpresa = 1
        Empresa = oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        If Empresa Is Nothing Then
            MsgBox("Empresa não localizada: " & CódigoDaEmpresa, MsgBoxStyle.Information)
            Return Nothing
        End If



        ' cpf becomes the CNPJCPF of the [Destinatario] section whenever no customer document of
        ' its own is available.
        cCNPJCPF = cpf
        cNomeCli = "Consumidor"

        ' The wait cursor stays on through the blocking waits on the monitor further down and is
        ' set back to the default at the end.
        Cursor = Cursors.WaitCursor
        ' Index 0 is read throughout as the order header, and both line loops start at index 1.
        If ListaDePedidos Is Nothing Then
            MsgBox("Pedido não encontrado.", MsgBoxStyle.Critical)
            Return Nothing
        End If

        If ListaDePedidos(0).valor < 0 Then
            MsgBox("Valor não pode ser negativo.", MsgBoxStyle.Critical)
            Return Nothing
        End If
        ' These accumulators are shared fields, so they are zeroed here on each call; otherwise
        ' values from the previous coupon would leak into this one.
        ItensDesconto = 0
        ws_DescontoTotal = 0
        ws_lctoDesconto.Clear()
        ws_descontoTroca = 0


        If ListaDePedidos(0).desconto > 0 Then
            ws_DescontoUnitário = ListaDePedidos(0).desconto
        End If
        ' The first pass only prepares the descriptions and sums the discount lines. For example,
        ' a "DESCONTO" line with valor -5.00 adds 5.00 and one with desconto 2.50 adds 2.50,
        ' giving ws_DescontoTotal = 7.50, each step rounded to two decimals.
        For x = 1 To ListaDePedidos.Count - 1
            If ListaDePedidos(x).Descrição.Trim = "" Then
                Produto = oProduto.ConsultarProdutoPorCódigo(ListaDePedidos(x).produto)
                ' A missing product keeps the blank; the second loop stops on it.
                If Produto IsNot Nothing Then ListaDePedidos(x).Descrição = Produto.estoque_descrição
            End If
            ' The match ignores case. ItensDesconto counts every such line, and the second pass
            ' uses that count to recognise the last product line.
            If ListaDePedidos(x).Descrição.ToUpper.Contains("DESCONTO") Then
                ItensDesconto += 1
                If ListaDePedidos(x).valor < 0 Then
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + (ListaDePedidos(x).valor * -1), 2)
                ElseIf ListaDePedidos(x).desconto > 0 Then
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + (ListaDePedidos(x).desconto), 2)
                Else
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + (ListaDePedidos(x).valor), 2)
                End If
            End If
        Next

        If ws_DescontoTotal < 0 Then ws_DescontoTotal = ws_DescontoTotal * -1

        ' ws_linha holds the whole file. Each section is a [Name] header followed by "key = value"
        ' lines and a blank line.
        ws_linha = "[infCFe]" & vbNewLine
        ' Fu_le_Meuini reads a setting from the program's own ini by section and key; most coupon
        ' settings come from its SAT section.
        ws_linha &= "Versao = " & Fu_le_Meuini("SAT", "Versao", 10).Trim & vbNewLine
        ws_linha &= vbNewLine

        ws_linha &= "[Identificacao]" & vbNewLine
        ' ModoSat decides between the configured signAC and test values. In test mode,
        ' VerificarACBR = S takes the CNPJ and the signature from the SATSwH section through
        ' Fu_le_MeuiniACBR, and any other setting writes fixed text.
        If Fu_le_Meuini("SAT", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha &= "CNPJ = 00000000000000" & vbNewLine
            ws_linha &= "signAC =" & Fu_le_Meuini("SAT", "signAC", 350).Trim & vbNewLine
            ws_linha &= vbNewLine
        Else
            If CaixaModulo.Fu_le_Meuini("Caixa", "VerificarACBR", 3).ToUpper = "S" Then
                ws_linha &= "CNPJ = " & Fu_le_MeuiniACBR("SATSwH", "CNPJ", 20) & vbNewLine
                ws_linha &= "signAC = " & Fu_le_MeuiniACBR("SATSwH", "Assinatura", 350) & vbNewLine
            Else
                ws_linha &= "CNPJ = " & "16716114000172" & vbNewLine
                ws_linha &= "signAC =" & "SGR-SAT SISTEMA DE GESTAO E RETAGUARDA Do SAT" & vbNewLine & vbNewLine
            End If

            ws_linha &= vbNewLine
        End If
        ' cUF is the first two characters of Empresas.Ibge; an Ibge of 3550308 yields 35.
        ws_linha &= "cUF = " & Mid(Empresas.Ibge, 1, 2) & vbNewLine
        ' The order number serves as both cNF and nCFe.
        ws_linha &= "cNF = " & ListaDePedidos(0).número & vbNewLine
        ws_linha &= "nserieSAT = " & Fu_le_Meuini("SAT", "SerialSAT", 350).Trim & vbNewLine
        ws_linha &= "nCFe = " & ListaDePedidos(0).número & vbNewLine
        ' Date and time are written in the machine's regional format.
        ws_linha &= "dEmi = " & FormatDateTime(Today, DateFormat.ShortDate) & vbNewLine
        ws_linha &= "hEmi = " & TimeOfDay & vbNewLine
        ' The same ModoSat test is repeated in three places, so tpAmb and the identification and
        ' issuer sections always follow one setting.
        If Fu_le_Meuini("SAT", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha &= "tpAmb = 1" & vbNewLine
        Else
            ws_linha &= "tpAmb = 2" & vbNewLine
        End If
        ws_linha &= "numeroCaixa = 1" & vbNewLine
        ws_linha &= vbNewLine

        ' In production the CNPJ, IE and IM come from the ini. Otherwise fixed test numbers are
        ' written. In both modes the name and address come from Empresa, with the complement taken
        ' from EndCobrança.
        ws_linha &= "[Emitente]" & vbNewLine
        If Fu_le_Meuini("SAT", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha &= "CNPJ =" & Fu_le_Meuini("SAT", "CNPJ", 50).Trim & vbNewLine
            ws_linha &= "IE = " & Fu_le_Meuini("SAT", "InscricaoEstadual", 50).Trim & vbNewLine
            ws_linha &= "IM =" & Fu_le_Meuini("SAT", "InscricaoMunicipal", 20).Trim & vbNewLine
            ws_linha &= "xNome =" & Empresa.NomeEmpresa & vbNewLine
            ws_linha &= "xFant =" & Empresa.Fantasia & vbNewLine
            ws_linha &= "indRatISSQN = N" & vbNewLine
            ws_linha &= "cRegTrib = " & Empresa.Regime & vbNewLine
            ws_linha &= "cRegTribISSQN =" & Empresa.Regime & vbNewLine
            ws_linha &= "xLgr =" & Empresa.Endereço.Trim & vbNewLine
            ws_linha &= "nro =" & Empresa.Numero.Trim & vbNewLine
            ws_linha &= "xCpl =" & Empresa.EndCobrança.Trim & " " & vbNewLine
            ws_linha &= "xBairro =" & Empresa.Bairro.Trim & vbNewLine
            ws_linha &= "xMun =" & Empresa.Cidade.Trim & vbNewLine
            ws_linha &= "CEP =" & Empresa.Cep.Trim & vbNewLine
            ws_linha &= "UF =" & Empresa.Estado.Trim & vbNewLine
        Else
            ws_linha &= "CNPJ =11111111111111" & vbNewLine
            ws_linha &= "IE =111111111111" & vbNewLine
            ws_linha &= "IM =123123" & vbNewLine
            ws_linha &= "indRatISSQN = N" & vbNewLine
            ws_linha &= "xNome =" & Empresa.NomeEmpresa & vbNewLine
            ws_linha &= "xFant =" & Empresa.Fantasia & vbNewLine
            ws_linha &= "xLgr =" & Empresa.Endereço.Trim & vbNewLine
            ws_linha &= "nro =" & Empresa.Numero.Trim & vbNewLine
            ws_linha &= "xCpl =" & Empresa.EndCobrança.Trim & vbNewLine
            ws_linha &= "xBairro =" & Empresa.Bairro.Trim & vbNewLine
            ws_linha &= "xMun =" & Empresa.Cidade.Trim & vbNewLine
            ws_linha &= "CEP =" & Empresa.Cep.Trim & vbNewLine
            ws_linha &= "UF =" & Empresa.Estado.Trim & vbNewLine
        End If
        ws_linha &= vbNewLine
        ws_linha &= "[Destinatario]" & vbNewLine
        ' A customer code above 0 with a loaded Cliente writes that customer's document, with
        ' points and slashes removed, or falls back to cpf when the document is blank. It also
        ' writes the name cut to 60 characters. Cliente and Endereço are read as they stand and
        ' are not loaded here. A missing customer, or no customer code, writes "Consumidor".
        If ListaDePedidos(0).cliente > 0 Then
            If Cliente Is Nothing Then
                ws_linha &= "CNPJCPF =" & cCNPJCPF & vbNewLine
                ws_linha &= "xNome =Consumidor" & vbNewLine
                ws_linha &= vbNewLine
            Else
                If Cliente.CgcCpf.Trim = "" Then
                    ws_linha &= "CNPJCPF =" & cCNPJCPF & vbNewLine
                Else
                    ws_linha &= "CNPJCPF =" & EliminaPontoseBarras(Cliente.CgcCpf) & vbNewLine
                End If
                ws_linha &= "xNome =" & Mid(Cliente.RazaoSocial, 1, 60) & vbNewLine
                If Not Endereço Is Nothing Then
                    ws_linha &= "[Entrega]" & vbNewLine
                    ws_linha &= "xLgr = " & Endereço.Rua.Trim & " " & vbNewLine
                    ' A blank number becomes "0". A blank district becomes " -- ", and a longer
                    ' one is cut to 20 characters.
                    ws_linha &= "nro = " & IIf(Endereço.Numero.Trim = "", "0", Endereço.Numero) & vbNewLine
                    ws_linha &= "xCpl =" & Endereço.Complemento.Trim & vbNewLine
                    ws_linha &= "xBairro = " & IIf(Endereço.Bairro.Trim = "", " -- ", Mid(Endereço.Bairro.Trim, 1, 20)) & vbNewLine
                    ws_linha &= "xMun = " & Endereço.Cidade.Trim & " " & vbNewLine
                    ws_linha &= "UF = " & Endereço.Estado & " " & vbNewLine
                    ws_linha &= vbNewLine
                End If
            End If
        Else
            ws_linha &= "CNPJCPF =" & cCNPJCPF & vbNewLine
            ws_linha &= "xNome =Consumidor" & vbNewLine
            ws_linha &= vbNewLine
        End If


        ' The rateio state is reset before the product pass. ws_DescontoRateado stays 0 for every
        ' item when there is no total discount, because only the rateio branch changes it.
        ws_totalimposto = 0
        ws_Item = 0
        ws_SomatorioDescontos = 0
        ws_DescontoRateado = 0
        For x = 1 To ListaDePedidos.Count - 1


            ' A product missing at this point ends the whole emission before sat.ini is written
            ' and before any command is sent.
            Produto = oProduto.ConsultarProdutoPorCódigo(ListaDePedidos(x).produto.Trim)
            If Produto Is Nothing Then
                MsgBox("Produto não encontrado: " & ListaDePedidos(x).produto, MsgBoxStyle.Information)
                Exit Function
            End If


            If ListaDePedidos(x).Descrição.Trim = "" Then
                ListaDePedidos(x).Descrição = Produto.estoque_descrição
            End If

            ' Lines with a negative value or quantity, or whose description contains "DESCONTO",
            ' are not products. The discount ones were already folded into ws_DescontoTotal and get
            ' no [ProdutoNNN] section. ws_Item counts only the items written and numbers every
            ' per-item section.
            If ListaDePedidos(x).valor < 0 Or ListaDePedidos(x).qte < 0 Or ListaDePedidos(x).Descrição.ToUpper.Contains("DESCONTO") Then
                Continue For
            End If
            ws_Item += 1

            ' Format(ws_Item, "000") turns item 1 into Produto001. The same number ties this
            ' item's ObsFiscoDet, ICMS, PIS and COFINS sections together.
            ws_linha &= "[Produto" & Format(ws_Item, "000") & "]" & vbNewLine
            ws_linha = ws_linha & "cProd =" & ListaDePedidos(x).produto & vbNewLine
            ws_linha &= "infAdProd =" & vbNewLine

            ' The barcode goes to cEAN only when its trimmed length is 13 and Ean13 accepts it;
            ' every other case writes an empty cEAN.
            If Produto.estoque_CodBarras.Trim <> "" Then
                If Produto.estoque_CodBarras.Trim.Length = 13 Then
                    If Ean13(Produto.estoque_CodBarras.Trim) Then
                        ws_linha &= "cEAN =" & Produto.estoque_CodBarras & vbNewLine
                    Else
                        ws_linha &= "cEAN =" & vbNewLine
                    End If
                Else
                    ws_linha &= "cEAN =" & vbNewLine
                End If
            Else
                ws_linha &= "cEAN =" & vbNewLine
            End If


            ws_linha &= "NCM =" & Produto.NCM & vbNewLine
            If ListaDePedidos(x).Descrição.Trim = "" Then
                ws_linha &= "xProd =" & Produto.estoque_descrição & vbNewLine
            Else
                ws_linha &= "xProd =" & ListaDePedidos(x).Descrição & vbNewLine
            End If

            ' The rule is looked up by "SAT", "F" and the product's SitTributária. With no rule,
            ' the item still goes out with CFOP 5102 and ws_cst "000", and ws_Regras = False. That
            ' flag later selects the fixed 18% ICMS and the product's own PIS/COFINS codes.
            Regras = oRegras.ConsultarRegrasPorNatureza("SAT", "F", Produto.SitTributária.Trim)

            If Regras Is Nothing Then
                MsgBox("Regra : " & Produto.SitTributária & " não encontrada para o produto:  " & Produto.estoque_codigo, MsgBoxStyle.Critical)
                LInhaLog &= Now & " - Regra não encontrada, produto: " & Produto.estoque_codigo & vbNewLine
                ws_linha &= "Cfop = 5102" & vbNewLine
                ws_Regras = False
                ws_cfop = "5102"
                ws_cst = "000"
            Else
                ws_linha &= "Cfop = " & Regras(0).cfop & vbNewLine
                ws_Regras = True
                ws_cfop = Regras(0).cfop
                ws_cst = Regras(0).sitTributariaNfe
            End If

            ws_linha &= "uCom =" & Mid(Produto.estoque_unidade, 1, 6) & vbNewLine
            ws_linha = ws_linha & "qCom =" & ListaDePedidos(x).qte & vbNewLine
            ' FormatNumber rounds to two decimals and adds digit grouping. Under a culture that
            ' groups with "." and uses "," for decimals, 2 × 617.25 becomes "1.234,50". The
            ' Replace then leaves "1234,50", which the arithmetic below converts back.
            ws_TotItem = FormatNumber(ListaDePedidos(x).valor * ListaDePedidos(x).qte, 2).Replace(".", "")

            ' Each item's share of the discount is its total as a percentage of header valor plus
            ' the discount, both rounded. For example, take header 99.00, a discount of 1.00 and
            ' items 33.33, 33.33 and 33.34. The items get 0.33, 0.33 and 0.33, so the running sum
            ' is 0.99. The last-item branch then adds 1.00 - 0.99, so the third item gets 0.34.
            If ws_DescontoTotal > 0 Then
                ws_PercRateioDesconto = FormatNumber(((ws_TotItem / (ListaDePedidos(0).valor + ws_DescontoTotal)) * 100), 2)
                ws_DescontoRateado = FormatNumber((ws_DescontoTotal * ws_PercRateioDesconto) / 100, 2)
                ws_SomatorioDescontos += ws_DescontoRateado


                ' When the rounded shares overshoot the total, this item's share is cut by the
                ' excess but never below 0.
                If ws_SomatorioDescontos > ws_DescontoTotal Then
                    ws_DescontoRateado = ws_DescontoRateado - ((ws_SomatorioDescontos) - (ws_DescontoTotal))
                    If ws_DescontoRateado < 0 Then ws_DescontoRateado = 0
                ElseIf (ListaDePedidos.Count - 1) - ItensDesconto = ws_Item Then
                    If ws_DescontoTotal < ws_SomatorioDescontos Then
                        ws_DescontoRateado = ws_DescontoRateado + (ws_DescontoTotal - ws_SomatorioDescontos)
                        ws_SomatorioDescontos += 0.01
                    Else
                        ws_DescontoRateado = ws_DescontoRateado + ((ws_DescontoTotal - ws_SomatorioDescontos))
                        ws_SomatorioDescontos += 0.01
                    End If
                End If


                ws_linha = ws_linha & "vUnCom =" & ListaDePedidos(x).valor & vbNewLine
                ws_linha = ws_linha & "vDesc =" & ws_DescontoRateado & vbNewLine
            Else
                ws_linha = ws_linha & "vUnCom =" & ListaDePedidos(x).valor & vbNewLine
                If ListaDePedidos(x).desconto > 0 Then
                    ws_linha = ws_linha & "vDesc =" & ListaDePedidos(x).desconto & vbNewLine
                End If
            End If

            ws_linha = ws_linha & "indRegra = A" & vbNewLine
            ws_linha = ws_linha & "vOutro = 0" & vbNewLine

            ' Every branch applies the same formula: the product's tributo percent of the item
            ' total, rounded. A tributo of 13.45 on 200.00 gives 26.90. The sum feeds vCFeLei12741
            ' in [Total].
            Select Case Mid(Produto.SitTributária, 1, 1)
                Case 0
                    ws_imposto = FormatNumber(((Produto.tributo * ws_TotItem) / 100), 2)
                Case 1
                    ws_imposto = FormatNumber(((Produto.tributo * ws_TotItem) / 100), 2)
                Case Else
                    ws_imposto = FormatNumber(((Produto.tributo * ws_TotItem) / 100), 2)
            End Select

            ws_totalimposto += ws_imposto

            ws_linha = ws_linha & "vItem12741 =" & FormatNumber(ws_imposto, 2) & vbNewLine

            ws_linha &= vbNewLine
            ' The ObsFiscoDet header is always written; the CEST field and text are added only
            ' when the product has a CEST.
            ws_linha &= "[ObsFiscoDet" & Format(ws_Item, "000") & "001]" & vbNewLine
            If Produto.cest.Trim <> "" Then
                ws_linha &= "xCampoDet = Cod. CEST" & vbNewLine
                ws_linha = ws_linha & "xTextoDet = " & Produto.cest & vbNewLine
            End If

            ws_linha &= vbNewLine
            ws_linha &= "[ICMS" & Format(ws_Item, "000") & "]" & vbNewLine

            ' Empresas.Regime "1" splits ws_cst into Orig, from the first character, and CSOSN,
            ' from the next three; ws_cst "0102" gives Orig 0 and CSOSN 102. Other regimes write a
            ' two-character CST and pICMS, vBC and vICMS.
            If Empresas.Regime = "1" Then
                ws_linha &= "Orig =" & Mid(ws_cst, 1, 1) & vbNewLine
                ws_linha &= "CSOSN =" & Mid(ws_cst, 2, 3) & vbNewLine
            Else
                If ws_Regras Then
                    ws_linha = ws_linha & "Orig =" & Mid(ws_cst, 1, 1) & vbNewLine
                    ws_linha = ws_linha & "CST =" & Mid(ws_cst, 2, 2) & vbNewLine
                    ' For a company whose name contains LOJAEXEMPLO, the rate follows the full
                    ' rule code and the base is net of the item's discount share. An item total of
                    ' 100 with a share of 6 at 18% writes vBC 94 and vICMS 16.92, unrounded.
                    If Empresa.NomeEmpresa.Contains("LOJAEXEMPLO") Then
                        Select Case Regras(0).sitTributariaNfe
                            Case "200"
                                ws_percIcms = 18
                            Case "041"
                                ws_percIcms = 0
                            Case Else
                                ws_percIcms = 18
                        End Select
                    Else
                        Select Case Mid(Regras(0).sitTributariaNfe, 2, 2)
                            Case "00", "20", "90"
                                ws_percIcms = 18
                            Case "40", "41", "50", "60"
                                ws_percIcms = 0
                            Case Else
                                ws_percIcms = 18
                        End Select
                    End If

                    If Empresa.NomeEmpresa.Contains("LOJAEXEMPLO") Then
                        ws_linha = ws_linha & "pICMS =" & ws_percIcms & vbNewLine
                        ws_linha = ws_linha & "vBC =" & (ws_TotItem - ws_DescontoRateado) & vbNewLine
                        ws_linha = ws_linha & "vICMS =" & (((ws_TotItem - ws_DescontoRateado) * ws_percIcms) / 100) & vbNewLine
                    Else
                        ' For other companies the rate follows the two CST characters, and the
                        ' base is the item total without its discount share; a 0% rate writes
                        ' zeros for all three fields.
                        If ws_percIcms > 0 Then
                            ws_linha = ws_linha & "pICMS =" & ws_percIcms & vbNewLine
                            ws_linha = ws_linha & "vBC =" & ws_TotItem & vbNewLine
                            ws_linha = ws_linha & "vICMS =" & ((ws_TotItem * ws_percIcms) / 100) & vbNewLine
                        Else
                            ws_linha = ws_linha & "pICMS =0" & vbNewLine
                            ws_linha = ws_linha & "vBC =0" & vbNewLine
                            ws_linha = ws_linha & "vICMS =0" & vbNewLine
                        End If
                    End If
                Else
                    ' With no rule, ICMS is written as Orig 0, CST 00 and 18% on the item total
                    ' net of its discount share.
                    ws_linha = ws_linha & "Orig =0" & vbNewLine
                    ws_linha = ws_linha & "CST =00" & vbNewLine
                    ws_linha = ws_linha & "vBC =" & (ws_TotItem - ws_DescontoRateado) & vbNewLine
                    ws_linha = ws_linha & "pICMS =18.00" & vbNewLine
                    ws_linha = ws_linha & "vICMS =" & (((ws_TotItem - ws_DescontoRateado) * 18) / 100) & vbNewLine
                End If

            End If
            ws_linha &= vbNewLine

            'Pis ini
            ' An item without a rule takes the product's own PIS/COFINS codes, as with no PIS setting.
            If ws_Regras And (Fu_le_Meuini("Produto", "PIS", 10).Trim <> "" Or Fu_le_Meuini("Produtos", "PIS", 10).Trim <> "") Then
                ' The ini holds PIS and COFINS as percentages, and the file gets them as
                ' fractions. A configured 0.65 writes pPIS 0.0065 and, on a base of 100, vPIS
                ' 0.65. This branch reads the "Produto" section and uses the discounted base.
                If Empresa.NomeEmpresa.Contains("LOJAEXEMPLO") Then
                    ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbNewLine
                    ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbNewLine
                    ws_linha = ws_linha & "vBC =" & (ws_TotItem - ws_DescontoRateado) & vbNewLine
                    ws_linha = ws_linha & "pPIS =" & Fu_le_Meuini("Produto", "PIS", 10) / 100 & vbNewLine
                    ws_linha = ws_linha & "vPIS =" & FormatNumber(((ws_TotItem - ws_DescontoRateado) * Fu_le_Meuini("Produto", "PIS", 10) / 100), 2) & vbNewLine
                    ws_linha &= vbNewLine
                    'COFINS
                    ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbNewLine
                    ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbNewLine
                    ws_linha = ws_linha & "vBC =" & (ws_TotItem - ws_DescontoRateado) & vbNewLine
                    ws_linha = ws_linha & "pCOFINS =" & Fu_le_Meuini("Produto", "COFINS", 10) / 100 & vbNewLine
                    ws_linha = ws_linha & "vCOFINS =" & FormatNumber(((ws_TotItem - ws_DescontoRateado) * Fu_le_Meuini("Produto", "COFINS", 10) / 100), 2) & vbNewLine
                    ws_linha &= vbNewLine
                Else
                    ' For other companies, only PIS type "01" is charged, at the "Produtos"
                    ' section rates on the undiscounted item total. Type "06" and all other types
                    ' write zero base, rate and value with the rule's CSTs.
                    Select Case Regras(0).tipoPis
                        Case "06"
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbNewLine
                            ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                            ws_linha = ws_linha & "pPIS =" & "0" & vbNewLine
                            ws_linha = ws_linha & "vPIS =" & "0" & vbNewLine
                            ws_linha &= vbNewLine
                            'COFINS
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbNewLine
                            ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                            ws_linha = ws_linha & "pCOFINS =" & "0" & vbNewLine
                            ws_linha = ws_linha & "vCOFINS =" & "0" & vbNewLine
                            ws_linha &= vbNewLine
                        Case "01"
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbNewLine
                            ws_linha = ws_linha & "vBC =" & ws_TotItem & vbNewLine
                            ws_linha = ws_linha & "pPIS =" & Fu_le_Meuini("Produtos", "PIS", 10) / 100 & vbNewLine
                            ws_linha = ws_linha & "vPIS =" & FormatNumber(ws_TotItem * Fu_le_Meuini("Produtos", "PIS", 10) / 100, 2) & vbNewLine
                            ws_linha &= vbNewLine
                            'COFINS
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbNewLine
                            ws_linha = ws_linha & "vBC =" & ws_TotItem & vbNewLine
                            ws_linha = ws_linha & "pCOFINS =" & Fu_le_Meuini("Produtos", "COFINS", 10) / 100 & vbNewLine
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber(ws_TotItem * Fu_le_Meuini("Produtos", "COFINS", 10) / 100, 2) & vbNewLine
                            ws_linha &= vbNewLine
                        Case Else
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbNewLine
                            ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                            ws_linha = ws_linha & "pPIS =" & "0" & vbNewLine
                            ws_linha = ws_linha & "vPIS =" & "0" & vbNewLine
                            ws_linha &= vbNewLine
                            'COFINS
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbNewLine
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbNewLine
                            ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                            ws_linha = ws_linha & "pCOFINS =" & "0" & vbNewLine
                            ws_linha = ws_linha & "vCOFINS =" & "0" & vbNewLine
                            ws_linha &= vbNewLine
                    End Select
                End If
            Else
                ' Zero-valued PIS and COFINS sections are written with the product's own CSTs.
                ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbNewLine
                ws_linha = ws_linha & "CST =" & Produto.CSTPis & vbNewLine
                ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                ws_linha = ws_linha & "pPIS =" & "0" & vbNewLine
                ws_linha = ws_linha & "vPIS =" & "0" & vbNewLine
                ws_linha &= vbNewLine
                'COFINS
                ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbNewLine
                ws_linha = ws_linha & "CST =" & Produto.CSTCofins & vbNewLine
                ws_linha = ws_linha & "vBC =" & "0" & vbNewLine
                ws_linha = ws_linha & "pCOFINS =" & "0" & vbNewLine
                ws_linha = ws_linha & "vCOFINS =" & "0" & vbNewLine
                ws_linha &= vbNewLine
            End If
            'Pis FIM
        Next x
        ' Only the summed Lei 12741 tax estimate is written in [Total].
        ws_linha &= "[Total]" & vbNewLine
        ws_linha = ws_linha & "vCFeLei12741 =" & FormatNumber(ws_totalimposto, 2) & vbNewLine
        ws_linha &= vbNewLine
        ' Grid rows whose value text is "0,00" or "0" are skipped. nPagto counts only written
        ' rows, so the sections stay contiguous. Column 0 is compared exactly against four names,
        ' and a nonzero row with any other name opens a section without cMP or vMP.
        If Caixax Is Nothing Then
            Dim nPagto As Integer = 0
            For Each Registro As DataGridViewRow In frmFormasPagtoDireto.dgvFormasPagto_Direto.Rows
                If Registro.Cells(1).Value <> "0,00" AndAlso Registro.Cells(1).Value <> "0" Then

                    nPagto += 1
                    ws_linha = ws_linha & "[Pagto" & Format(nPagto, "000") & "]" & vbNewLine
                    If Registro.Cells(0).Value = "DINHEIRO" Then
                        ws_linha = ws_linha & "cMP = 01" & vbNewLine
                        ws_linha = ws_linha & "vMP =" & FormatNumber(Registro.Cells(1).Value, 2).Replace(".", "") & vbNewLine
                    ElseIf Registro.Cells(0).Value = "CARTÃO CRÉDITO" Then
                        ws_linha = ws_linha & "cMP = 03" & vbNewLine
                        ws_linha = ws_linha & "vMP =" & FormatNumber(Registro.Cells(1).Value, 2).Replace(".", "") & vbNewLine
                    ElseIf Registro.Cells(0).Value = "CARTÃO DÉBITO" Then
                        ws_linha = ws_linha & "cMP = 04" & vbNewLine
                        ws_linha = ws_linha & "vMP =" & FormatNumber(Registro.Cells(1).Value, 2).Replace(".", "") & vbNewLine
                    ElseIf Registro.Cells(0).Value = "CHEQUE" Then
                        ws_linha = ws_linha & "cMP = 02" & vbNewLine
                        ws_linha = ws_linha & "vMP =" & FormatNumber(Registro.Cells(1).Value, 2).Replace(".", "") & vbNewLine
                    End If

                End If
            Next
        Else
            ' Every Caixax entry gets a section numbered from 1. Its Recebimento is matched by
            ' substring in the order shown, and the first match wins: "CARTÃO DÉBITO" hits DÉBITO
            ' and gets 04, while a bare "CARTÃO" falls through to 03. PIX, OUTROS and unmatched
            ' names all get 99.
            For x = 0 To Caixax.Count - 1
                ws_linha = ws_linha & "[Pagto" & Format(x + 1, "000") & "]" & vbNewLine
                If Caixax(x).Recebimento.ToUpper.Contains("DINHEIRO") Then
                    ws_linha = ws_linha & "cMP = 01" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("CHEQUE") Then
                    ws_linha = ws_linha & "cMP = 02" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("CRÉDITO") Or Caixax(x).Recebimento.ToUpper.Contains("CREDITO") Then
                    ws_linha = ws_linha & "cMP = 03" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("DEBITO") Or Caixax(x).Recebimento.ToUpper.Contains("DÉBITO") Then
                    ws_linha = ws_linha & "cMP = 04" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("CARTÃO") Or Caixax(x).Recebimento.ToUpper.Contains("CARTAO") Then
                    ws_linha = ws_linha & "cMP = 03" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("BOLETO BANCÁRIO") Then
                    ws_linha = ws_linha & "cMP = 15" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("DEPÓSITO BANCÁRIO") Then
                    ws_linha = ws_linha & "cMP = 16" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("PIX") Then
                    ws_linha = ws_linha & "cMP = 99" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("TRANSFERÊNCIA BANCÁRIA") Then
                    ws_linha = ws_linha & "cMP = 18" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("PROGRAMA DE FIDELIDADE(CASHBACK)") Then
                    ws_linha = ws_linha & "cMP = 19" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("SEM PAGAMENTO") Then
                    ws_linha = ws_linha & "cMP = 90" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                ElseIf Caixax(x).Recebimento.ToUpper.Contains("OUTROS") Then
                    ws_linha = ws_linha & "cMP = 99" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                Else
                    ws_linha = ws_linha & "cMP = 99" & vbNewLine
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(x).valor, 2).Replace(".", "") & vbNewLine
                End If
            Next
        End If


        ws_linha &= vbNewLine
        ws_linha &= "[DadosAdicionais]" & vbNewLine

        ' ImprimirNumeroDoPedido = S prefixes the order notes with "Pedido:" and the order number.
        If Fu_le_Meuini("SAT", "ImprimirNumeroDoPedido", 3).Trim.ToUpper = "S" Then
            ws_linha = ws_linha & "infCpl =Pedido: " & ListaDePedidos(0).número & " " & ListaDePedidos(0).obs & vbNewLine
        Else
            ws_linha = ws_linha & "infCpl =" & ListaDePedidos(0).obs & vbNewLine
        End If
        ws_linha = ws_linha & vbNewLine
        ' The single fiscal observation takes its field name from MensagemFixa and leaves the text
        ' empty.
        ws_linha &= "[ObsFisco001]" & vbNewLine
        ws_linha = ws_linha & "xCampo = " & Fu_le_Meuini("SAT", "MensagemFixa", 50).Trim & vbNewLine
        ws_linha &= "xTexto = " & vbNewLine
        ' A failure here shows the error and ends the method before any command reaches the
        ' monitor; ws_erro is zeroed whether or not it fails.
        Try
            LogSefaz.log(ws_linha, App_Path() & "\SAT\sat.ini")
        Catch ex As Exception
            MsgBox("Erro Gerando Arquivo Txt. " & Err.Description)
            Exit Function
        Finally
            ws_erro = 0
        End Try

        Refresh()
        NomeArquivoSat = ""
        Cursor = Cursors.WaitCursor
        ' ws_ok and Rejeição are cleared before each command so that a previous reply cannot count
        ' as success; ws_função records which command is pending.
        ws_ok = False
        Rejeição = False
        ws_função = "CriarEnviarCFe"
        LimparLog.log(PathSaiNfe)
        ' The command names the sat.ini just produced, by the same App_Path()-based path.
        MeuLog.log("SAT.CriarEnviarCFe(" & App_Path() & "\SAT\sat.ini)", PathEntNfe)
        ' The command for the monitor is written to PathEntNfe. This wait polls once a second and
        ' ends as soon as any file exists at PathSaiNfe, which is why that path is passed to
        ' LimparLog first.
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1 * 1000)
        End While

        ' ws_ok and Xmotivo are checked right after the reply is parsed. On failure, nothing is
        ' recorded, printed or copied.
        LerLogACBR.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox(Xmotivo, MsgBoxStyle.Critical)
            LInhaLog &= Now & " SAT - Erro na emissão do pedido: " & Pedido & " erro: " & Xmotivo & vbNewLine
            Exit Function
        End If


        ' The emission reply is cleared so that the print step's wait does not end on it.
        LimparLog.log(PathSaiNfe)

        ' The coupon file is expected at PathCFe\vendas\ followed by a four-digit year and
        ' two-digit month, then "AD" and the key, with ".xml" appended when ws_chave lacks it.
        If ws_chave.Contains(".xml") Then
            NomeArquivoSat = Fu_le_MeuiniACBR("SAT", "PathCFe", 200).Trim & "\vendas\" & Format(Year(Today), "0000") & Format(Month(Today), "00") & "\AD" & ws_chave
        Else
            NomeArquivoSat = Fu_le_MeuiniACBR("SAT", "PathCFe", 200).Trim & "\vendas\" & Format(Year(Today), "0000") & Format(Month(Today), "00") & "\AD" & ws_chave & ".xml"
        End If
        ' Printing defaults to on; only PerguntarImprimir = S lets the operator turn it off.
        ImprimeSAT = True
        If Fu_le_Meuini("SAT", "PerguntarImprimir", 3).Trim.ToUpper = "S" Then
            If MsgBox("Cupom Gerado, deseja imprimir Cupom Fiscal ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbNo Then
                ImprimeSAT = False
            Else
                ImprimeSAT = True
            End If
        End If
        LInhaLog &= Now & " - inserindo registro no sat.mdb " & NomeArquivoSat & vbNewLine
        ' The record is inserted after every successful emission, whatever the print choice, with
        ' the header total.
        InserirRegistroSAT(ListaDePedidos(0).valor, Pedido)
        If ImprimeSAT Then
            ' The print command is sent only if the coupon file exists at the expected path;
            ' otherwise the miss is logged and shown.
            If IO.File.Exists(NomeArquivoSat) Then
                ws_ok = False
                Rejeição = False
                ws_função = "ImprimirExtratoVenda"
                LimparLog.log(PathSaiNfe)
                MeuLog.log("SAT.ImprimirExtratoVenda(" & NomeArquivoSat & ")", PathEntNfe)
                Do While Dir(PathSaiNfe) = ""
                Loop

                LerLogACBR.log(ws_nota, PathSaiNfe)
                If Not ws_ok Then
                    MsgBox(Xmotivo, MsgBoxStyle.OkOnly)
                    LInhaLog &= Now & " SAT - Erro ao imprimir SAT não localizado: " & Pedido & " erro: " & Xmotivo & vbNewLine
                End If
            Else
                LInhaLog &= Now & " - Erro ao imprimir, arquivo SAT não localizado:" & NomeArquivoSat & vbNewLine
                MsgBox("Erro ao imprimir extrato, Arquivo SAT não localizado: " & NomeArquivoSat, MsgBoxStyle.Critical)
            End If
        End If
        ' The reply is cleared again whether printing ran or was skipped.
        LimparLog.log(PathSaiNfe)
        'Copiar arquivo para pasta autorizadas
        Try
            If ws_chave.Contains(".xml") Then
                ' The copy goes to a "month-year" folder under SAT/Autorizadas, with "#00" giving
                ' a two-digit month. A failed copy only shows a message, and the method still
                ' finishes normally.
                FileCopy(NomeArquivoSat, PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year & "\AD" & ws_chave)
            Else
                FileCopy(NomeArquivoSat, PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year & "\AD" & ws_chave & ".xml")
            End If

        Catch ex As Exception
            MsgBox("Erro copiando XML Autorizado para a pasta autorizadas." & Err.Description, MsgBoxStyle.Critical)
        End Try

        ' The normal cursor comes back only on this path.
        Cursor = Cursors.Default
    End Function
End Class
