' Builds a SAT fiscal receipt (CF-e) as INI-style text from the order held in ListaDePedidos and
' writes it to SAT\sat.ini. It then passes that file to an external bridge by exchanging files: a
' command line goes to PathEntNfe and the reply is polled from PathSaiNfe. Row 0 of ListaDePedidos
' is the order header (total, header discount, number, client, notes) and rows 1 onward are item
' lines; discount lines are summed first, then spread over the item lines. After a successful
' emission the method records the sale, optionally prints the extract through a second bridge
' command, and copies the authorized XML to a month folder. It relies on shared form state filled
' beforehand: ListaDePedidos, Cliente, Endereço, Caixax, Empresas and the payment grid.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography
Imports System.IO

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form
#Region "SAT"

    ' SAT
    Public Function ImprimirSATACBR_2(ByVal Pedido As Integer, ByVal cpf As String)

        ' A zero or non-numeric company code falls back to company 1 before the lookup.
        If Val(CódigoDaEmpresa) = 0 Then
            CódigoDaEmpresa = 1
        End If
        ' The company record supplies the emitter name and address written below; a missing record
        ' stops the method before any text is built.
        Empresa = oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        If Empresa Is Nothing = True Then
            MsgBox("Empresa não localizada: " & CódigoDaEmpresa, MsgBoxStyle.Information)
            Exit Function
        End If

        ' The cpf argument becomes the buyer document whenever no registered client document is
        ' available for the Destinatario section.
        cCNPJCPF = cpf
        cNomeCli = "Consumidor"

        Me.Cursor = Cursors.WaitCursor
        ' Pedido is not used to load the order; ListaDePedidos must already hold it, and Pedido
        ' only appears in log text and in the call that records the sale.
        If ListaDePedidos Is Nothing = True Then
            MsgBox("Pedido não encontrado.", MsgBoxStyle.Critical)
            Exit Function
        End If
        ' Row 0 is the order header, and a negative order total aborts the emission.
        If ListaDePedidos(0).valor < 0 Then
            MsgBox("Valor não pode ser negativo.", MsgBoxStyle.Critical)
            Exit Function
        End If
        ' These discount accumulators are shared fields, so they are reset here; otherwise a
        ' previous sale's totals would leak into this sale's proration.
        ItensDesconto = 0
        ws_DescontoTotal = 0
        ws_lctoDesconto.Clear()
        ws_descontoTroca = 0

        If ListaDePedidos(0).desconto > 0 Then
            ws_DescontoUnitário = ListaDePedidos(0).desconto
        End If
        ' First pass over the item lines fills blank descriptions from the product record and
        ' totals every line whose description contains DESCONTO. A negative value adds its
        ' absolute amount, otherwise the line's own desconto field if positive, otherwise its
        ' value; for example, lines of -5.00 and 3.00 give 8.00.
        For i = 1 To ListaDePedidos.Count - 1
            If ListaDePedidos(i).Descrição.Trim = "" Then
                Produto = oProduto.ConsultarProdutoPorCódigo(ListaDePedidos(i).produto)
                ' A missing product keeps the blank; the second loop stops on it.
                If Produto IsNot Nothing Then ListaDePedidos(i).Descrição = Produto.estoque_descrição
            End If
            If ListaDePedidos(i).Descrição.ToUpper.Contains("DESCONTO") Then
                ItensDesconto += 1
                If ListaDePedidos(i).valor < 0 Then
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + (ListaDePedidos(i).valor * -1), 2)
                ElseIf ListaDePedidos(i).desconto > 0 Then
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + ListaDePedidos(i).desconto, 2)
                Else
                    ws_DescontoTotal = FormatNumber(ws_DescontoTotal + ListaDePedidos(i).valor, 2)
                End If
            End If
        Next

        ' Keeps the summed discount positive, since the proration below divides by the header
        ' total plus this amount.
        If ws_DescontoTotal < 0 Then ws_DescontoTotal = ws_DescontoTotal * -1

        ' Monta aqui o corpo do CFe

        ws_linha = "[infCFe]" & vbCrLf
        ' Each section is written as a "[Section]" header followed by "key = value" lines and a
        ' blank line; the SAT2 section of the program's own INI supplies version, mode, serial and
        ' signature.
        ws_linha = ws_linha & "Versao = " & Fu_le_Meuini("SAT2", "Versao", 10).Trim & vbCrLf
        ws_linha = ws_linha & vbCrLf
        ws_linha = ws_linha & "[Identificacao]" & vbCrLf
        ' Production mode takes the software-house CNPJ as a fixed literal and the signature from
        ' settings. Otherwise the values come from the bridge's INI when VerificarACBR is S, or
        ' from fixed test values.
        If Fu_le_Meuini("SAT2", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha = ws_linha & "CNPJ = " & "07293766000150" & vbCrLf
            ws_linha = ws_linha & "signAC =" & Fu_le_Meuini("SAT2", "signAC", 350).Trim & vbCrLf
            ws_linha = ws_linha & vbCrLf
        Else
            If Fu_le_Meuini("Caixa", "VerificarACBR", 3).ToUpper = "S" Then
                ws_linha = ws_linha & "CNPJ = " & Fu_le_MeuiniACBR("SATSwH", "CNPJ", 20) & vbCrLf
                ws_linha = ws_linha & "signAC = " & Fu_le_MeuiniACBR("SATSwH", "Assinatura", 350) & vbCrLf
            Else
                ws_linha = ws_linha & "CNPJ = 16716114000172" & vbCrLf
                ws_linha = ws_linha & "signAC =SGR-SAT SISTEMA DE GESTAO E RETAGUARDA Do SAT" & vbCrLf & vbCrLf
            End If
            ws_linha = ws_linha & vbCrLf
        End If
        ' The first two digits of the IBGE municipality code are the state code.
        ws_linha = ws_linha & "cUF = " & Mid(Empresas.Ibge, 1, 2) & vbCrLf
        ' The order number is used both as cNF and as nCFe.
        ws_linha = ws_linha & "cNF = " & ListaDePedidos(0).número & vbCrLf
        ws_linha = ws_linha & "nserieSAT = " & Fu_le_Meuini("SAT2", "SerialSAT", 350).Trim & vbCrLf
        ws_linha = ws_linha & "nCFe = " & ListaDePedidos(0).número & vbCrLf
        ws_linha = ws_linha & "dEmi = " & FormatDateTime(Today, DateFormat.ShortDate) & vbCrLf
        ws_linha = ws_linha & "hEmi = " & TimeOfDay & vbCrLf
        ' tpAmb is 1 only when ModoSat reads PRODUCAO after trimming and upper-casing; any other
        ' value gives 2.
        If Fu_le_Meuini("SAT2", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha = ws_linha & "tpAmb = 1" & vbCrLf
        Else
            ws_linha = ws_linha & "tpAmb = 2" & vbCrLf
        End If
        ws_linha = ws_linha & "numeroCaixa = 1" & vbCrLf
        ws_linha = ws_linha & vbCrLf

        ws_linha = ws_linha & "[Emitente]" & vbCrLf
        ' In production the emitter's tax IDs come from settings, and name and address come from
        ' the company record. In any other mode fixed test IDs are written with the same address
        ' fields.
        If Fu_le_Meuini("SAT2", "ModoSat", 20).Trim.ToUpper = "PRODUCAO" Then
            ws_linha = ws_linha & "CNPJ =" & Fu_le_Meuini("SAT2", "CNPJ", 50).Trim & vbCrLf
            ws_linha = ws_linha & "IE = " & Fu_le_Meuini("SAT2", "InscricaoEstadual", 50).Trim & vbCrLf
            ws_linha = ws_linha & "IM =" & Fu_le_Meuini("SAT2", "InscricaoMunicipal", 20).Trim & vbCrLf
            ws_linha = ws_linha & "xNome =" & Empresa.NomeEmpresa & vbCrLf
            ws_linha = ws_linha & "xFant =" & Empresa.Fantasia & vbCrLf
            ws_linha = ws_linha & "indRatISSQN = N" & vbCrLf
            ws_linha = ws_linha & "cRegTrib = " & Empresa.Regime & vbCrLf
            ws_linha = ws_linha & "cRegTribISSQN =" & Empresa.Regime & vbCrLf
            ws_linha = ws_linha & "xLgr =" & Empresa.Endereço.Trim & vbCrLf
            ws_linha = ws_linha & "nro =" & Empresa.Numero.Trim & vbCrLf
            ws_linha = ws_linha & "xCpl =" & Empresa.EndCobrança.Trim & " " & vbCrLf
            ws_linha = ws_linha & "xBairro =" & Empresa.Bairro.Trim & vbCrLf
            ws_linha = ws_linha & "xMun =" & Empresa.Cidade.Trim & vbCrLf
            ws_linha = ws_linha & "CEP =" & Empresa.Cep.Trim & vbCrLf
            ws_linha = ws_linha & "UF =" & Empresa.Estado.Trim & vbCrLf
        Else
            ws_linha = ws_linha & "CNPJ =11111111111111" & vbCrLf
            ws_linha = ws_linha & "IE =111111111111" & vbCrLf
            ws_linha = ws_linha & "IM =123123" & vbCrLf
            ws_linha = ws_linha & "indRatISSQN = N" & vbCrLf
            ws_linha = ws_linha & "xNome =" & Empresa.NomeEmpresa & vbCrLf
            ws_linha = ws_linha & "xFant =" & Empresa.Fantasia & vbCrLf
            ws_linha = ws_linha & "xLgr =" & Empresa.Endereço.Trim & vbCrLf
            ws_linha = ws_linha & "nro =" & Empresa.Numero.Trim & vbCrLf
            ws_linha = ws_linha & "xCpl =" & Empresa.EndCobrança.Trim & vbCrLf
            ws_linha = ws_linha & "xBairro =" & Empresa.Bairro.Trim & vbCrLf
            ws_linha = ws_linha & "xMun =" & Empresa.Cidade.Trim & vbCrLf
            ws_linha = ws_linha & "CEP =" & Empresa.Cep.Trim & vbCrLf
            ws_linha = ws_linha & "UF =" & Empresa.Estado.Trim & vbCrLf
        End If
        ws_linha = ws_linha & vbCrLf

        ws_linha = ws_linha & "[Destinatario]" & vbCrLf
        ' A registered client (cliente > 0) that was loaded into Cliente supplies its document,
        ' stripped of punctuation, and a name cut to 60 characters; a blank client document falls
        ' back to the cpf argument. Every other case writes the argument with the name Consumidor.
        If ListaDePedidos(0).cliente > 0 Then
            If Cliente Is Nothing = True Then
                ws_linha = ws_linha & "CNPJCPF =" & cCNPJCPF & vbCrLf
                ws_linha = ws_linha & "xNome =" & "Consumidor" & vbCrLf
                ws_linha = ws_linha & vbCrLf
            Else
                If Cliente.CgcCpf.Trim = "" Then
                    ws_linha = ws_linha & "CNPJCPF =" & cCNPJCPF & vbCrLf
                Else
                    ws_linha = ws_linha & "CNPJCPF =" & EliminaPontoseBarras(Cliente.CgcCpf) & vbCrLf
                End If

                ws_linha = ws_linha & "xNome =" & Mid(Cliente.RazaoSocial, 1, 60) & vbCrLf
                ' The Entrega section is added only when an address was loaded for a loaded
                ' client. A blank number becomes 0, a blank district becomes " -- ", and a
                ' district is cut to 20 characters.
                If Endereço Is Nothing = False Then
                    ws_linha = ws_linha & "[Entrega]" & vbCrLf

                    ws_linha = ws_linha & "xLgr = " & Endereço.Rua.Trim & " " & vbCrLf
                    ws_linha = ws_linha & "nro = " & IIf(Endereço.Numero.Trim = "", "0", Endereço.Numero) & vbCrLf
                    ws_linha = ws_linha & "xCpl =" & Endereço.Complemento.Trim & vbCrLf
                    ws_linha = ws_linha & "xBairro = " & IIf(Endereço.Bairro.Trim = "", " -- ", Mid(Endereço.Bairro.Trim, 1, 20)) & vbCrLf
                    ws_linha = ws_linha & "xMun = " & Endereço.Cidade.Trim & " " & vbCrLf
                    ws_linha = ws_linha & "UF = " & Endereço.Estado & " " & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                End If
            End If
        Else
            ws_linha = ws_linha & "CNPJCPF =" & cCNPJCPF & vbCrLf
            ws_linha = ws_linha & "xNome =" & "Consumidor" & vbCrLf
            ws_linha = ws_linha & vbCrLf
        End If

        ' The second pass writes one product, ICMS and PIS/COFINS group per emitted item line;
        ' ws_Item numbers the groups 001, 002 and so on, counting only the lines that are emitted.
        ws_totalimposto = 0
        ws_Item = 0
        ws_SomatorioDescontos = 0
        ws_DescontoRateado = 0
        For i = 1 To ListaDePedidos.Count - 1
            ' A missing product stops the whole emission here, before sat.ini is written or the
            ' bridge is called.
            Produto = oProduto.ConsultarProdutoPorCódigo(ListaDePedidos(i).produto.Trim())
            If Produto Is Nothing Then
                MsgBox("Produto não encontrado: " & ListaDePedidos(i).produto, MsgBoxStyle.Information)
                Exit Function
            End If
            If ListaDePedidos(i).Descrição.Trim = "" Then
                ListaDePedidos(i).Descrição = Produto.estoque_descrição
            End If
            ' Lines with a negative value or quantity, and lines whose description contains
            ' DESCONTO, get no product section and do not advance ws_Item. Discount lines reach the
            ' receipt only through vDesc.
            If ListaDePedidos(i).valor < 0 Or ListaDePedidos(i).qte < 0 Or ListaDePedidos(i).Descrição.ToUpper.Contains("DESCONTO") Then
                Continue For
            End If
            ws_Item = ws_Item + 1
            ws_linha = ws_linha & "[Produto" & Format(ws_Item, "000") & "]" & vbCrLf
            ws_linha = ws_linha & "cProd =" & ListaDePedidos(i).produto & vbCrLf
            ws_linha = ws_linha & "infAdProd =" & vbCrLf
            ' cEAN carries the barcode only when it is 13 characters long and Ean13 accepts it;
            ' any other barcode is sent empty.
            If Produto.estoque_CodBarras.Trim <> "" Then
                If Produto.estoque_CodBarras.Trim.Length = 13 Then
                    If Ean13(Produto.estoque_CodBarras.Trim) = True Then
                        ws_linha = ws_linha & "cEAN =" & Produto.estoque_CodBarras & vbCrLf
                    Else
                        ws_linha = ws_linha & "cEAN =" & vbCrLf
                    End If
                Else
                    ws_linha = ws_linha & "cEAN =" & vbCrLf
                End If
            Else
                ws_linha = ws_linha & "cEAN =" & vbCrLf
            End If
            ws_linha = ws_linha & "NCM =" & Produto.NCM & vbCrLf
            If ListaDePedidos(i).Descrição.Trim = "" Then
                ws_linha = ws_linha & "xProd =" & Produto.estoque_descrição & vbCrLf
            Else
                ws_linha = ws_linha & "xProd =" & ListaDePedidos(i).Descrição & vbCrLf
            End If
            ' Rules are looked up by the SAT scope, "F" and the product's tax situation, and the
            ' first returned rule supplies the CFOP, the CST and the PIS/COFINS codes. Without a
            ' rule the item falls back to CFOP 5102 and CST 000 and is logged, and ws_Regras set
            ' to False later selects the fallback ICMS and PIS/COFINS branches.
            Regras = oRegras.ConsultarRegrasPorNatureza("SAT", "F", Produto.SitTributária.Trim)
            If Regras Is Nothing Then
                MsgBox("Regra : " & Produto.SitTributária & " não encontrada para o produto: " & " " & Produto.estoque_codigo, MsgBoxStyle.Critical)
                LInhaLog = LInhaLog & Now & " - Regra não encontrada, produto: " & Produto.estoque_codigo & vbCrLf
                ws_linha = ws_linha & "Cfop = 5102" & vbCrLf
                ws_Regras = False
                ws_cfop = "5102"
                ws_cst = "000"
            Else
                ws_linha = ws_linha & "Cfop = " & Regras(0).cfop & vbCrLf
                ws_Regras = True
                ws_cfop = Regras(0).cfop
                ws_cst = Regras(0).sitTributariaNfe
            End If
            ' The unit is cut to six characters.
            ws_linha = ws_linha & "uCom =" & Mid(Produto.estoque_unidade, 1, 6) & vbCrLf
            ws_linha = ws_linha & "qCom =" & ListaDePedidos(i).qte & vbCrLf
            ' The item total is value times quantity, rounded to two places. With a comma-decimal
            ' culture, which the grid's "0,00" test below implies, removing dots strips thousand
            ' separators, so 1.234,50 becomes 1234,50 before the value is converted.
            ws_TotItem = FormatNumber(ListaDePedidos(i).valor * ListaDePedidos(i).qte, 2).Replace(".", "")
            ' With a summed discount, each item gets a share proportional to its total over the
            ' gross order (header total plus discount). For example, three items of 10.00 with a
            ' 1.00 discount each get 33.33 percent, or 0.33; the last item then absorbs the 0.01
            ' difference and ends at 0.34, so the shares add up to 1.00.
            If ws_DescontoTotal > 0 Then
                ws_PercRateioDesconto = FormatNumber((ws_TotItem / (ListaDePedidos(0).valor + ws_DescontoTotal) * 100), 2)
                ws_DescontoRateado = FormatNumber(ws_DescontoTotal * ws_PercRateioDesconto / 100, 2)
                ws_SomatorioDescontos = ws_SomatorioDescontos + ws_DescontoRateado
                ' If rounding pushed the running sum past the total, this item's share is reduced
                ' by the excess, never below zero.
                If ws_SomatorioDescontos > ws_DescontoTotal Then
                    ws_DescontoRateado = ws_DescontoRateado - (ws_SomatorioDescontos - ws_DescontoTotal)
                    If ws_DescontoRateado < 0 Then ws_DescontoRateado = 0
                ElseIf (ListaDePedidos.Count - 1 - ItensDesconto) = ws_Item Then ' Somando o desconto pois é o último item
                    ' The last item is found by comparing ws_Item with the number of item lines
                    ' minus the discount lines, and it receives the whole remaining difference
                    ' between the total and the running sum.
                    If ws_DescontoTotal < ws_SomatorioDescontos Then
                        ws_DescontoRateado += ws_DescontoTotal - ws_SomatorioDescontos
                        ws_SomatorioDescontos += 0.01
                    Else
                        ws_DescontoRateado += ws_DescontoTotal - ws_SomatorioDescontos
                        ws_SomatorioDescontos += 0.01
                    End If
                End If
                ws_linha = ws_linha & "vUnCom =" & ListaDePedidos(i).valor & vbCrLf
                ws_linha = ws_linha & "vDesc =" & ws_DescontoRateado & vbCrLf
            Else
                ' Without a summed discount, only the line's own desconto field becomes vDesc, and
                ' only when it is positive.
                ws_linha = ws_linha & "vUnCom =" & ListaDePedidos(i).valor & vbCrLf
                If ListaDePedidos(i).desconto > 0 Then
                    ws_linha = ws_linha & "vDesc =" & ListaDePedidos(i).desconto & vbCrLf
                End If
            End If
            ws_linha = ws_linha & "indRegra = A" & vbCrLf
            ws_linha = ws_linha & "vOutro = 0" & vbCrLf

            ' Every branch computes the same estimate, tributo percent of the item total; for
            ' example, tributo 12.5 on 80.00 gives 10.00. These estimates add up in
            ' ws_totalimposto for the Total section.
            Select Case Mid(Produto.SitTributária, 1, 1)
                Case 0
                    ws_imposto = FormatNumber(Produto.tributo * ws_TotItem / 100, 2)
                Case 1
                    ws_imposto = FormatNumber(Produto.tributo * ws_TotItem / 100, 2)
                Case Else
                    ws_imposto = FormatNumber(Produto.tributo * ws_TotItem / 100, 2)
            End Select

            ws_totalimposto = ws_totalimposto + ws_imposto
            ws_linha = ws_linha & "vItem12741 =" & FormatNumber(ws_imposto, 2) & vbCrLf
            ws_linha = ws_linha & vbCrLf
            ' The ObsFiscoDet section is written for every emitted item, with the CEST fields only
            ' when the product has one.
            ws_linha = ws_linha & "[ObsFiscoDet" & Format(ws_Item, "000") & "001]" & vbCrLf
            If Produto.cest.Trim <> "" Then
                ws_linha = ws_linha & "xCampoDet = Cod. CEST" & vbCrLf
                ws_linha = ws_linha & "xTextoDet = " & Produto.cest & vbCrLf
            End If
            ws_linha = ws_linha & vbCrLf
            ws_linha = ws_linha & "[ICMS" & Format(ws_Item, "000") & "]" & vbCrLf
            ' Regime 1 sends the origin plus a three-digit CSOSN taken from the code. Other
            ' regimes send the origin plus a two-digit CST; for example, "060" gives origin 0 and
            ' CST 60.
            If Empresas.Regime = "1" Then
                ws_linha = ws_linha & "Orig =" & Mid(ws_cst, 1, 1) & vbCrLf
                ws_linha = ws_linha & "CSOSN =" & Mid(ws_cst, 2, 3) & vbCrLf
            Else
                If ws_Regras Then
                    ws_linha = ws_linha & "Orig =" & Mid(ws_cst, 1, 1) & vbCrLf
                    ws_linha = ws_linha & "CST =" & Mid(ws_cst, 2, 2) & vbCrLf
                    ' For companies whose name contains the fixed marker, the rate is chosen from
                    ' the full code: 041 gives 0 and every other code gives 18. Elsewhere it comes
                    ' from the CST digits, where 40, 41, 50 and 60 give 0 and all other codes give
                    ' 18.
                    If Empresa.NomeEmpresa.Contains("FORMOSA") Then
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
                    ' The marked company computes ICMS on the item total minus its discount share;
                    ' for example, 100.00 less 5.00 at 18 gives a base of 95 and ICMS of 17.1.
                    ' Other companies use the full item total when the rate is positive and write
                    ' zeros otherwise.
                    If Empresa.NomeEmpresa.Contains("FORMOSA") Then
                        ws_linha = ws_linha & "pICMS =" & ws_percIcms & vbCrLf
                        ws_linha = ws_linha & "vBC =" & ws_TotItem - ws_DescontoRateado & vbCrLf
                        ws_linha = ws_linha & "vICMS =" & ((ws_TotItem - ws_DescontoRateado) * ws_percIcms) / 100 & vbCrLf
                    ElseIf ws_percIcms > 0 Then
                        ws_linha = ws_linha & "pICMS =" & ws_percIcms & vbCrLf
                        ws_linha = ws_linha & "vBC =" & ws_TotItem & vbCrLf
                        ws_linha = ws_linha & "vICMS =" & (ws_TotItem * ws_percIcms) / 100 & vbCrLf
                    Else
                        ws_linha = ws_linha & "pICMS =0" & vbCrLf
                        ws_linha = ws_linha & "vBC =0" & vbCrLf
                        ws_linha = ws_linha & "vICMS =0" & vbCrLf
                    End If
                Else ' Regra não encontrada
                    ws_linha = ws_linha & "Orig =0" & vbCrLf
                    ws_linha = ws_linha & "CST =00" & vbCrLf
                    ' Without a rule, ICMS uses CST 00 at 18 percent on the item total minus its
                    ' discount share.
                    ws_linha = ws_linha & "vBC =" & ws_TotItem - ws_DescontoRateado & vbCrLf
                    ws_linha = ws_linha & "pICMS =18.00" & vbCrLf
                    ws_linha = ws_linha & "vICMS =" & ((ws_TotItem - ws_DescontoRateado) * 18) / 100 & vbCrLf
                End If
            End If
            ws_linha = ws_linha & vbCrLf

            '<<<----PIS/Cofins---->>>
            ' An item without a rule takes the product's own PIS/COFINS codes, as with no PIS setting.
            If ws_Regras And (Fu_le_Meuini("Produto", "PIS", 10).Trim <> "" Or Fu_le_Meuini("Produtos", "PIS", 10).Trim <> "") Then
                ' The marked company reads its rates from the Produto section and applies them to
                ' the discounted total. Other companies read the Produtos section, and only PIS
                ' code 01 carries a base and amounts; every other code is written as zeros.
                If Empresa.NomeEmpresa.Contains("FORMOSA") Then
                    ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbCrLf
                    ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbCrLf
                    ws_linha = ws_linha & "vBC =" & ws_TotItem - ws_DescontoRateado & vbCrLf
                    ws_linha = ws_linha & "pPIS =" & Fu_le_Meuini("Produto", "PIS", 10) / 100 & vbCrLf
                    ws_linha = ws_linha & "vPIS =" & FormatNumber((ws_TotItem - ws_DescontoRateado) * Fu_le_Meuini("Produto", "PIS", 10) / 100, 2) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                    ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbCrLf
                    ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbCrLf
                    ws_linha = ws_linha & "vBC =" & ws_TotItem - ws_DescontoRateado & vbCrLf
                    ws_linha = ws_linha & "pCOFINS =" & Fu_le_Meuini("Produto", "COFINS", 10) / 100 & vbCrLf
                    ws_linha = ws_linha & "vCOFINS =" & FormatNumber((ws_TotItem - ws_DescontoRateado) * Fu_le_Meuini("Produto", "COFINS", 10) / 100, 2) & vbCrLf
                    ws_linha = ws_linha & vbCrLf
                Else ' Outras Empresas
                    Select Case Regras(0).tipoPis
                        Case "06"
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbCrLf
                            ws_linha = ws_linha & "vBC =0" & vbCrLf
                            ws_linha = ws_linha & "pPIS =0" & vbCrLf
                            ws_linha = ws_linha & "vPIS =0" & vbCrLf
                            ws_linha = ws_linha & vbCrLf
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbCrLf
                            ws_linha = ws_linha & "vBC =0" & vbCrLf
                            ws_linha = ws_linha & "pCOFINS =0" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =0" & vbCrLf
                            ws_linha = ws_linha & vbCrLf
                        Case "01"
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbCrLf
                            ws_linha = ws_linha & "vBC =" & ws_TotItem & vbCrLf
                            ws_linha = ws_linha & "pPIS =" & Fu_le_Meuini("Produtos", "PIS", 10) / 100 & vbCrLf
                            ws_linha = ws_linha & "vPIS =" & FormatNumber(ws_TotItem * Fu_le_Meuini("Produtos", "PIS", 10) / 100, 2) & vbCrLf
                            ws_linha = ws_linha & vbCrLf
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbCrLf
                            ws_linha = ws_linha & "vBC =" & ws_TotItem & vbCrLf
                            ws_linha = ws_linha & "pCOFINS =" & Fu_le_Meuini("Produtos", "COFINS", 10) / 100 & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber(ws_TotItem * Fu_le_Meuini("Produtos", "COFINS", 10) / 100, 2) & vbCrLf
                            ws_linha = ws_linha & vbCrLf
                        Case Else
                            ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoPis & vbCrLf
                            ws_linha = ws_linha & "vBC =0" & vbCrLf
                            ws_linha = ws_linha & "pPIS =0" & vbCrLf
                            ws_linha = ws_linha & "vPIS =0" & vbCrLf
                            ws_linha = ws_linha & vbCrLf
                            ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbCrLf
                            ws_linha = ws_linha & "CST =" & Regras(0).tipoCofins & vbCrLf
                            ws_linha = ws_linha & "vBC =0" & vbCrLf
                            ws_linha = ws_linha & "pCOFINS =0" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =0" & vbCrLf
                            ws_linha = ws_linha & vbCrLf

                    End Select
                End If
            Else
                ws_linha = ws_linha & "[PIS" & Format(ws_Item, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "CST =" & Produto.CSTPis & vbCrLf
                ws_linha = ws_linha & "vBC =0" & vbCrLf
                ws_linha = ws_linha & "pPIS =0" & vbCrLf
                ws_linha = ws_linha & "vPIS =0" & vbCrLf
                ws_linha = ws_linha & vbCrLf
                ws_linha = ws_linha & "[COFINS" & Format(ws_Item, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "CST =" & Produto.CSTCofins & vbCrLf
                ws_linha = ws_linha & "vBC =0" & vbCrLf
                ws_linha = ws_linha & "pCOFINS =0" & vbCrLf
                ws_linha = ws_linha & "vCOFINS =0" & vbCrLf
                ws_linha = ws_linha & vbCrLf
            End If
        Next
        ' vCFeLei12741 is the sum of the per-item tax estimates written above.
        ws_linha = ws_linha & "[Total]" & vbCrLf
        ws_linha = ws_linha & "vCFeLei12741 =" & FormatNumber(ws_totalimposto, 2) & vbCrLf
        ws_linha = ws_linha & vbCrLf

        ' Payments come from the direct payment grid when Caixax is Nothing, and from the Caixax
        ' entries otherwise; amounts go through the same dot removal as item totals.
        If Caixax Is Nothing = True Then
            Dim cont = 0
            ' Grid rows whose value cell reads exactly "0,00" or "0" are skipped and take no
            ' number, so the sections stay consecutive. Names must match exactly, and a row with
            ' any other name still gets a Pagto header but no cMP or vMP.
            For Each pagto As DataGridViewRow In frmFormasPagtoDireto.dgvFormasPagto_Direto.Rows
                If pagto.Cells(1).Value <> "0,00" AndAlso pagto.Cells(1).Value <> "0" Then
                    cont += 1
                    ws_linha = ws_linha & "[Pagto" & Format(cont, "000") & "]" & vbCrLf
                    If pagto.Cells(0).Value = "DINHEIRO" Then
                        ws_linha = ws_linha & "cMP = 01" & vbCrLf
                        ws_linha = ws_linha & "vMP =" & FormatNumber(pagto.Cells(1).Value, 2).Replace(".", "") & vbCrLf
                    ElseIf pagto.Cells(0).Value = "CARTÃO CRÉDITO" Then
                        ws_linha = ws_linha & "cMP = 03" & vbCrLf
                        ws_linha = ws_linha & "vMP =" & FormatNumber(pagto.Cells(1).Value, 2).Replace(".", "") & vbCrLf
                    ElseIf pagto.Cells(0).Value = "CARTÃO DÉBITO" Then
                        ws_linha = ws_linha & "cMP = 04" & vbCrLf
                        ws_linha = ws_linha & "vMP =" & FormatNumber(pagto.Cells(1).Value, 2).Replace(".", "") & vbCrLf
                    ElseIf pagto.Cells(0).Value = "CHEQUE" Then
                        ws_linha = ws_linha & "cMP = 02" & vbCrLf
                        ws_linha = ws_linha & "vMP =" & FormatNumber(pagto.Cells(1).Value, 2).Replace(".", "") & vbCrLf
                    End If
                End If
            Next
        Else
            ' Each Caixax entry takes a section, and its description is tested by substring in
            ' this order, so the first match wins. A "CARTÃO DÉBITO" entry passes the credit test
            ' and lands on 04, a bare card name gets 03, and any unmatched text gets 99.
            For i = 0 To Caixax.Count - 1
                ws_linha = ws_linha & "[Pagto" & Format(i + 1, "000") & "]" & vbCrLf
                If Caixax(i).Recebimento.ToUpper.Contains("DINHEIRO") Then
                    ws_linha = ws_linha & "cMP = 01" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("CHEQUE") Then
                    ws_linha = ws_linha & "cMP = 02" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("CRÉDITO") Or Caixax(i).Recebimento.ToUpper.Contains("CREDITO") Then
                    ws_linha = ws_linha & "cMP = 03" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("DEBITO") Or Caixax(i).Recebimento.ToUpper.Contains("DÉBITO") Then
                    ws_linha = ws_linha & "cMP = 04" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("CARTÃO") Or Caixax(i).Recebimento.ToUpper.Contains("CARTAO") Then
                    ws_linha = ws_linha & "cMP = 03" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("BOLETO BANCÁRIO") Then
                    ws_linha = ws_linha & "cMP = 15" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("DEPÓSITO BANCÁRIO") Then
                    ws_linha = ws_linha & "cMP = 16" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("PIX") Then
                    ws_linha = ws_linha & "cMP = 99" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("TRANSFERÊNCIA BANCÁRIA") Then
                    ws_linha = ws_linha & "cMP = 18" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("PROGRAMA DE FIDELIDADE(CASHBACK)") Then
                    ws_linha = ws_linha & "cMP = 19" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("SEM PAGAMENTO") Then
                    ws_linha = ws_linha & "cMP = 90" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                ElseIf Caixax(i).Recebimento.ToUpper.Contains("OUTROS") Then
                    ws_linha = ws_linha & "cMP = 99" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                Else
                    ws_linha = ws_linha & "cMP = 99" & vbCrLf
                    ws_linha = ws_linha & "vMP =" & FormatNumber(Caixax(i).valor, 2).Replace(".", "") & vbCrLf
                End If
            Next
        End If
        ws_linha = ws_linha & vbCrLf
        ws_linha = ws_linha & "[DadosAdicionais]" & vbCrLf

        ' With ImprimirNumeroDoPedido set to S, the order number is placed before the order notes.
        If Fu_le_Meuini("SAT2", "ImprimirNumeroDoPedido", 3).Trim.ToUpper = "S" Then
            ws_linha = ws_linha & "infCpl =Pedido: " & ListaDePedidos(0).número & " " & ListaDePedidos(0).obs & vbCrLf
        Else
            ws_linha = ws_linha & "infCpl =" & ListaDePedidos(0).obs & vbCrLf
        End If
        ws_linha = ws_linha & vbCrLf
        ws_linha = ws_linha & "[ObsFisco001]" & vbCrLf
        ws_linha = ws_linha & "xCampo = " & Fu_le_Meuini("SAT2", "MensagemFixa", 50).Trim & vbCrLf
        ws_linha = ws_linha & "xTexto = " & vbCrLf
        ' A write failure shows a message and stops before the bridge call, so no earlier sat.ini
        ' is sent.
        Try
            LogSefaz.log(ws_linha, App_Path() & "\SAT\sat.ini")
        Catch ex As Exception
            MsgBox("Erro Gerando Arquivo Txt. " & Err.Description)
            Exit Function
        Finally
            ws_erro = 0
        End Try
        Me.Refresh()

        ' The flags are reset so the outcome read below comes only from this bridge reply.
        NomeArquivoSat = ""
        Me.Cursor = Cursors.WaitCursor
        ws_ok = False
        Rejeição = False
        ws_função = "CriarEnviarCFe"
        ' The reply file is cleared before the command is written; otherwise the wait loop could
        ' pick up a stale reply from an earlier call.
        LimparLog.log(PathSaiNfe)
        MeuLog.log("SAT.CriarEnviarCFe(" & App_Path() & "\SAT\sat.ini)", PathEntNfe)
        ' Polls once per second until the reply file exists, with no time limit, so the form keeps
        ' waiting for as long as the bridge gives no reply.
        Do While Dir$(PathSaiNfe, FileAttribute.Normal) = ""
            Threading.Thread.Sleep(1000)
        Loop
        ' After the reply is parsed, ws_ok decides success and Xmotivo carries the message shown
        ' and logged on failure.
        LerLogACBR.log(ws_nota, PathSaiNfe)
        If ws_ok = False Then
            MsgBox(Xmotivo, MsgBoxStyle.Critical)
            LInhaLog = LInhaLog & Now & " SAT - Erro na emissão do pedido: " & Pedido & " erro: " & Xmotivo & vbCrLf
            Exit Function
        End If
        LimparLog.log(PathSaiNfe)
        ' The XML path is the bridge's PathCFe setting plus vendas, a YYYYMM folder and AD
        ' followed by the key, adding .xml only when the key lacks it.
        If ws_chave.Contains(".xml") Then
            NomeArquivoSat = Fu_le_MeuiniACBR("SAT", "PathCFe", 200).Trim & "\vendas\" & Format(Year(Today), "0000") & Format(Month(Today), "00") & "\AD" & ws_chave
        Else
            NomeArquivoSat = Fu_le_MeuiniACBR("SAT", "PathCFe", 200).Trim & "\vendas\" & Format(Year(Today), "0000") & Format(Month(Today), "00") & "\AD" & ws_chave & ".xml"
        End If

        ' Printing defaults to yes; the operator is asked only when PerguntarImprimir in the SAT
        ' section is S.
        ImprimeSAT = True
        If Fu_le_Meuini("SAT", "PerguntarImprimir", 3).Trim.ToUpper = "S" Then
            If MsgBox("Cupom Gerado, deseja imprimir Cupom Fiscal ?", MsgBoxStyle.Question + vbYesNo) = vbNo Then
                ImprimeSAT = False
            Else
                ImprimeSAT = True
            End If
        End If
        LInhaLog = LInhaLog & Now & " - inserindo registro no sat.mdb " & NomeArquivoSat & vbCrLf
        ' The sale is recorded after emission whether or not the extract is printed.
        InserirRegistroSAT(ListaDePedidos(0).valor, Pedido)

        If ImprimeSAT Then
            ' The print command is sent only when the XML exists. A print failure is reported and
            ' logged but does not stop the copy below.
            If IO.File.Exists(NomeArquivoSat) Then
                ws_ok = False
                Rejeição = False
                ws_função = "ImprimirExtratoVenda"
                LimparLog.log(PathSaiNfe)
                MeuLog.log("SAT.ImprimirExtratoVenda(" & NomeArquivoSat & ")", PathEntNfe)
                ' Uses the same file exchange as emission, but this loop checks for the reply file
                ' without pausing.
                Do
                Loop Until Dir$(PathSaiNfe, FileAttribute.Normal) <> ""
                LerLogACBR.log(ws_nota, PathSaiNfe)
                If ws_ok = False Then
                    MsgBox(Xmotivo, MsgBoxStyle.OkOnly)
                    LInhaLog = LInhaLog & Now & " SAT - Erro ao imprimir SAT não localizado: " & Pedido & " erro: " & Xmotivo & vbCrLf
                End If
            Else
                LInhaLog = LInhaLog & Now & " - Erro ao imprimir, arquivo SAT não localizado:" & NomeArquivoSat & vbCrLf
                MsgBox("Erro ao imprimir extrato, Arquivo SAT não localizado: " & NomeArquivoSat, MsgBoxStyle.Critical)
            End If
        End If

        ' Clears the reply file so the next bridge call starts from an empty exchange.
        LimparLog.log(PathSaiNfe)

        ' The XML is copied to a two-digit month, dash, year folder under SAT/Autorizadas. A copy
        ' failure is only reported, since the emission has already succeeded.
        Try
            If ws_chave.Contains(".xml") Then
                FileCopy(NomeArquivoSat, PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year & "\AD" & ws_chave)
            Else
                FileCopy(NomeArquivoSat, PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year & "\AD" & ws_chave & ".xml")
            End If
        Catch ex As Exception
            MsgBox("Erro copiando XML Autorizado para a pasta autorizadas." & Err.Description, MsgBoxStyle.Critical)
        End Try

        ' Restores the default cursor that was switched to the wait cursor at the start of the
        ' method.
        Me.Cursor = Cursors.Default
    End Function

#End Region

End Class
