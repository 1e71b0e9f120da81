' Lists the NFC-e invoices of a date range, checks that each one's authorized XML is present,
' gathers those XMLs and their cancellation events into a monthly folder, prints a PDF summary and
' starts an external compacting tool on that folder. On load the form picks the previous month,
' fills the grid through Filtrar and runs verificar at once. verificar reads the grid columns that
' Filtrar's query names and asks VerificarXMLAutorizado about each file. Only when no XML is
' missing does it write the ini setting, call ListaFaturaPDF and start the tool. Button5_Click
' instead copies the selected rows' XMLs under PastaSistema and builds the fixed-width text in
' ws_NOTFIS, while PathResposta and pathEvento, set on load, are the source folders for both
' paths.
Imports System.IO
Imports BllNFe
Imports System.Data.OleDb
Imports Root.Reports

Public Class GerenciarXML
    ''' <summary>
    ''' Fixed-width text built only by Button5_Click. It holds header records first, then one block
    ''' per authorized selected row, and is started again from "000" on each click.
    ''' </summary>
    Dim ws_NOTFIS As String
    ''' <summary>
    ''' Count of notes handled by the last run of verificar or Button5_Click; each of them resets it
    ''' to zero before its loop.
    ''' </summary>
    Dim contadorNotas As Integer
    ''' <summary>
    ''' Folder where verificar looks for cancellation event files; set on load to the same folder as
    ''' PathResposta.
    ''' </summary>
    Dim pathEvento As String
    ''' <summary>
    ''' Business object and model used by Button5_Click to load the company whose code is
    ''' CódigoDaEmpresa, whose data fills the header records.
    ''' </summary>
    Dim oempresas As New BLL.Empresa
    Private empresas As New Model.Empresa
    ''' <summary>
    ''' Set once on load to the previous month, the period Data1 and Data2 start with.
    ''' </summary>
    Dim mes, ano As Integer

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks the grid filled by Filtrar and marks each row's XML column, copying authorized XMLs
    ''' and cancellation events into a month folder named after Data1. Only if no XML is missing
    ''' does it go on to the PDF and the compacting tool. It reads the columns número, chave, motivo
    ''' and situação and writes XML; these exist only after Filtrar's query, and DataGridView column
    ''' lookup by name ignores case, so "número" finds "Número".
    ''' </summary>
    Private Sub verificar()

        ' An empty grid means the filter returned no rows, so there is nothing to check or copy.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Selecionar Filtro de Nota Fiscal.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Contador = 0
        contadorNotas = 0
        Dim contadorErros As Integer = 0
        Dim tempPathXML As String
        Dim chave As String
        Cursor = Cursors.WaitCursor
        ' The folder name comes from Data1 alone: a start date in month 3 gives "03-" plus the
        ' year. A Data2 in a later month still writes into the Data1 folder.
        tempPathXML = App_Path() & "\NFC-e\XML\" & Format(Month(Data1.Value), "00") & "-" & Year(Data1.Value) & "\"
        Label2.Text = tempPathXML
        ' CreateDirectory does nothing when the folder already exists, so reruns keep earlier
        ' copies.
        Directory.CreateDirectory(tempPathXML)
        For Each i In DataGridView1.Rows
            ' The first row with no número, or the grid's blank new row, ends the whole loop
            ' rather than just skipping that row.
            If IsDBNull(DataGridView1.Rows(i.index).Cells("número").Value) = True Or DataGridView1.Rows(i.index).IsNewRow Then Exit For
            ' Rows without a key, or whose motivo contains INUTIL, get no file work and no XML
            ' text, but still count in contadorNotas further down.
            If IsDBNull(DataGridView1.Rows(i.index).Cells("chave").Value) = True Or
                DataGridView1.Rows(i.index).Cells("chave").Value.ToString = "" Or
                DataGridView1.Rows(i.index).Cells("motivo").Value.ToString.Contains("INUTIL") Or
               DataGridView1.Rows(i.index).Cells("motivo").Value.ToString.Contains("INUTIL.") Then
            Else
                ' The key is trimmed because file names are built from it directly, as
                ' PathResposta\<chave>-nfe.xml.
                chave = DataGridView1.Rows(i.index).Cells("chave").Value.trim
                ' The month folder was created above, since File.Copy does not create folders.
                If System.IO.File.Exists(tempPathXML & chave & "-nfe.xml") = False Then
                    ' Not yet in the month folder: the source in PathResposta must exist and be
                    ' authorized before it is copied. A missing source is the only case that
                    ' raises contadorErros and so blocks the later steps.
                    If System.IO.File.Exists(PathResposta & "\" & chave & "-nfe.xml") Then
                        If VerificarXMLAutorizado(PathResposta & "\" & chave & "-nfe.xml") = False Then
                            DataGridView1.Rows(i.index).Cells("XML").Value = "XML não autorizado"
                            DataGridView1.Rows(i.index).DefaultCellStyle.BackColor = Color.Red
                        Else
                            System.IO.File.Copy(PathResposta & "\" & chave & "-nfe.xml", tempPathXML & "\" & chave & "-nfe.xml")
                            DataGridView1.Rows(i.index).Cells("XML").Value = "OK"
                        End If
                    Else
                        contadorErros += 1
                        DataGridView1.Rows(i.index).Cells("XML").Value = "Não Encontrado"
                        DataGridView1.Rows(i.index).DefaultCellStyle.BackColor = Color.Red
                    End If
                Else
                    ' Already in the month folder: it is re-checked but not copied again, so a
                    ' non-authorized copy left there keeps being reported on each run.
                    If VerificarXMLAutorizado(tempPathXML & "\" & chave & "-nfe.xml") = False Then
                        DataGridView1.Rows(i.index).Cells("XML").Value = "XML não autorizado"
                        DataGridView1.Rows(i.index).DefaultCellStyle.BackColor = Color.Red
                    Else
                        DataGridView1.Rows(i.index).Cells("XML").Value = "OK"
                    End If
                End If
                ' The cancellation event is looked for once the invoice XML is checked, whether it was
                ' copied now or already in the monthly folder.
                If DataGridView1.Rows(i.index).Cells("situação").Value.ToString = "C" Then
                    ' The event file name is a fixed prefix, the key and a fixed suffix. It is
                    ' copied only when the month folder lacks it, and in both cases the row text
                    ' gets a suffix, e.g. "OK - Evento de cancelamento". A missing event only
                    ' changes the text and does not raise contadorErros.
                    If File.Exists(pathEvento & "\110111" & chave & "01-proceventoNFE.xml") Then
                        If File.Exists(tempPathXML & "\110111" & chave & "01-proceventoNFE.xml") Then
                        Else
                            File.Copy(pathEvento & "\110111" & chave & "01-proceventoNFE.xml", tempPathXML & "\110111" & chave & "01-proceventoNFE.xml")
                        End If
                        DataGridView1.Rows(i.index).Cells("XML").Value = DataGridView1.Rows(i.index).Cells("XML").Value & " - Evento de cancelamento"
                    Else
                        DataGridView1.Rows(i.index).Cells("XML").Value = DataGridView1.Rows(i.index).Cells("XML").Value & " -Não encontrado Evento"
                    End If
                End If

            End If
            ' Refreshing per row lets the user see progress while the loop holds the UI thread.
            DataGridView1.Refresh()
            contadorNotas = contadorNotas + 1
            ' Moving the current cell to the next row makes the grid scroll along with the check.
            If Not DataGridView1.Rows(i.index + 1).IsNewRow Then DataGridView1.CurrentCell = DataGridView1.Rows(i.index + 1).Cells(1)
        Next

        Cursor = Cursors.Default
        ' Any missing XML stops here: no ini change, no PDF and no compacting. The user can put
        ' the files in place and run the check again with Button2.
        If contadorErros > 0 Then
            MsgBox("Atenção!! Foram verificados " & contadorNotas & " notas, sendo que " & contadorErros & " XMLs não foram encontrados, verificar pendência e tentar novamente.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The ini setting is written and the PDF made before the tool is started with the NFC-e
        ' argument; Shell returns without waiting for the tool to finish.
        If File.Exists(App_Path() & "\compactarpasta.ex") Then
            EscreveIni("EnvioXML", "ModoEnvio", "NFC-e")
            ListaFaturaPDF()
            Shell(App_Path() & "\compactarpasta.ex NFC-e", vbNormalFocus)
        Else
            MsgBox("Verificar compactarpasta.ex", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Reads the NFC-e invoices from Data1 to Data2 with their customer names and draws a per-note
    ''' list with column totals into a PDF, then opens it. Rows with a DBNull flag or flag C are
    ''' listed by label only and kept out of the totals.
    ''' </summary>
    Sub ListaFaturaPDF()
        Dim oEmpresa As New BLL.Empresa
        Dim empresa As New Model.Empresa

        empresa = oEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        Conexao = New OleDbConnection(ConnectionString)


        ' Both branches select the same columns. Only the date literals differ: quoted text from
        ' ConverteDataSQL for SQL, #MM-dd-yyyy# for the other provider.
        If TipoBcoDados = "SQL" Then
            MySql = "select f.número,Natureza, f.emissão,c.razaosocial,f.totalnota as Total,f.qtevolume,f.seupedido as PedCli,f.pedido,f.pesoBruto,f.Frete,f.cidade,f.estado "
            MySql = MySql & ",f.icmsubst as ICMSST,f.obs,f.valoricms as ICMS,f.totalprodutos as Produtos ,f.vicmsufdest,f.vFCPSTRet,f.desconto,f.cliente,f.flag "
            MySql = MySql & " from fatura f,clientes c "
            MySql = MySql & " where f.emissão >='" & ConverteDataSQL(Data1.Value) & "' And f.emissão <= '" & ConverteDataSQL(Data2.Value) & "' And natureza ='NFC-e' " & _
                " and motivo <> 'INUTIL'  "
            ' This is an inner join written in the where clause, so an invoice whose customer code
            ' has no match in clientes is left out of the list.
            MySql = MySql & " And f.cliente = c.codigocliente   "
            MySql = MySql & " order by f.emissão,f.número "
        Else
            MySql = "select f.número,Natureza, f.emissão,c.razaosocial,f.totalnota as Total,f.qtevolume,f.seupedido as PedCli,f.pedido,f.pesoBruto,f.Frete,f.cidade,f.estado "
            MySql = MySql & ",f.icmsubst as ICMSST,f.obs,f.valoricms as ICMS,f.totalprodutos as Produtos ,f.vicmsufdest,f.vFCPSTRet,f.desconto,f.cliente,f.flag "
            MySql = MySql & " from fatura f,clientes c "
            MySql = MySql & " where f.emissão >=#" & Format(Data1.Value, "MM-dd-yyyy") & "# And f.emissão <= #" & Format(Data2.Value, "MM-dd-yyyy") & "# And natureza ='NFC-e' " & _
                " and motivo <> 'INUTIL' "
            MySql = MySql & " And f.cliente = c.codigocliente  "
            MySql = MySql & " order by f.emissão,f.número "

        End If

        Dim Conexao_Bco_Dados As OleDbConnection = New OleDbConnection()
        Conexao_Bco_Dados.ConnectionString = ConnectionString
        Dim Comando As OleDbCommand
        Dim tb As OleDbDataReader
        Comando = Conexao_Bco_Dados.CreateCommand()
        Conexao_Bco_Dados.Open()
        Comando.CommandText = MySql
        ' The reader stays open while the pages are drawn, and its connection is closed only after
        ' the totals are placed.
        tb = Comando.ExecuteReader()

        Me.Cursor = Cursors.WaitCursor
        Dim report As New Report(New PdfFormatter())
        Dim page As New Page(report)
        Dim fdef As New FontDef(report, "Arial")
        Dim fdctr As New FontDef(report, FontDef.StandardFont.Courier)

        Dim fpdob As New FontPropMM(fdef, 2)

        Dim fpdnegrito As New FontPropMM(fdef, 4)
        fpdnegrito.bBold = True

        Dim fpcab As New FontPropMM(fdef, 2)
        fpcab.bBold = True
        Dim pp As New PenPropMM(report, 0.2, Color.Black)
        Dim ppR As New PenPropMM(report, 0.4, Color.Black)
        Dim fpTextonormal As FontProp = New FontPropMM(fdctr, 1.3)
        Dim fptextoNegrito As FontProp = New FontPropMM(fdctr, 2.5)
        Dim fptextoNegritoR As FontProp = New FontPropMM(fdctr, 3.2)
        Dim fpcabCodigoBarra As New FontDef(report, "c39hrp36dltt")

        Dim fpTextoLinhaItem As FontProp = New FontPropMM(New FontDef(report, FontDef.StandardFont.Helvetica), 5)
        Dim altura As String = 10
        Dim br As New BarcodeLib.Barcode()
        Dim paginas As Integer = 0
        Dim status As Boolean
        Dim ydel As Integer
        status = True
        ydel = 41
        Dim LinhaCabeçalho As String
        ' The logo is drawn only when the file exists, since Dir returns an empty string
        ' otherwise.
        If Dir(App_Path() & "\Imagens\Logo.jpg") <> "" Then
            Dim file As String = App_Path() & "\Imagens\Logo.jpg"
            page.AddCB_MM(30, 20, New RepImageMM(file, 50, 20))
        End If
        ' The header layout runs from ydel 10, in millimetres: title at 20, rule at 22, column
        ' heads at 23, rule at 26 and first row at 29.
        ydel = 10
        page.AddCB_MM(5, New RepString(fpdnegrito, empresa.NomeEmpresa))
        LinhaCabeçalho = Trim(empresa.Endereço) & "," & Trim(empresa.Numero) & " - " & Trim(empresa.Bairro) & " - " & Trim(empresa.Cidade) & " - " & Trim(empresa.Estado) & " CEP:" & Trim(empresa.Cep)
        page.AddCB_MM(9, New RepString(fpdob, LinhaCabeçalho))
        LinhaCabeçalho = "Fone: " & Trim(empresa.Fone)
        ' The phone line is printed only when EndEntrega is not DBNull, and then with EndEntrega
        ' shown as the e-mail.
        If Not IsDBNull(empresa.EndEntrega) Then
            page.AddCB_MM(12, New RepString(fpdob, LinhaCabeçalho & " e-mail: " & Trim(empresa.EndEntrega)))
        End If
        page.AddLT_MM(190, ydel, New RepString(fpdob, TimeOfDay))
        page.AddLT_MM(190, ydel + 5, New RepString(fpdob, Today))
        ydel += 10

        page.AddCB_MM(100, ydel, New RepString(fptextoNegrito, "NFC-e do período de " & Data1.Value.ToShortDateString & " a " & Data2.Value.ToShortDateString))
        ydel += 2
        page.AddLT_MM(5, ydel, New RepLineMM(pp, 200, 0))
        ydel += 1
        ' The column heads are one spaced string, so their spacing has to be kept in line with the
        ' x positions used for each field below.
        page.AddLT_MM(5, ydel, New RepString(fpTextonormal, "Número          Emissão       Cliente                                                                                                            Pedido   Cidade                                                    Estado    Produtos       Frete      Desconto         Icms       IcmsST    IcmsUFDest    FCPSTRet           Total"))
        ydel += 3
        page.AddLT_MM(5, ydel, New RepLineMM(pp, 200, 0))
        ydel += 3
        Dim ntotal As Decimal
        Dim Tprodutos As Decimal
        Dim Tfrete As Decimal
        Dim Tdesconto As Decimal
        Dim Ticms As Decimal
        Dim Ticmsst As Decimal
        Dim TvicmsUfDest As Decimal
        Dim TvFCPSTRet As Decimal

        Do While tb.Read()
            page.AddLT_MM(5, ydel, New RepString(fpTextonormal, tb("Número")))
            If TipoBcoDados = "SQL" Then
                ' SQL values are read as text with the year first, and characters 9-10, 6-7 and
                ' 1-4 are put in day/month/year order. The other provider's text already begins
                ' with the date, so its first 10 characters are used.
                page.AddLT_MM(15, ydel, New RepString(fpTextonormal, Mid(tb("Emissão"), 9, 2) & "/" & Mid(tb("Emissão"), 6, 2) & "/" & Mid(tb("Emissão"), 1, 4)))
            Else
                page.AddLT_MM(15, ydel, New RepString(fpTextonormal, Mid(tb("Emissão"), 1, 10)))
            End If
            ' The customer name is cut to 45 characters so it ends before the Pedido column at 85
            ' mm.
            page.AddLT_MM(26, ydel, New RepString(fpTextonormal, Mid(tb("RazaoSocial"), 1, 45)))
            If IsDBNull(tb("pedido")) = False Then page.AddLT_MM(85, ydel, New RepString(fpTextonormal, tb("pedido")))
            If IsDBNull(tb("cidade")) = False Then
                page.AddLT_MM(92, ydel, New RepString(fpTextonormal, tb("cidade")))
                page.AddLT_MM(123, ydel, New RepString(fpTextonormal, tb("estado")))
            End If

            ' A DBNull flag prints INUTIL. and flag C prints CANCELADA, both in the Total column.
            ' Only other rows print values and add to the totals, so rows with totals 100, 50
            ' (flag C) and 20 give ntotal 120.
            If IsDBNull(tb("flag")) Then
                page.AddRT_MM(205, ydel, New RepString(fpTextonormal, "INUTIL."))
            ElseIf tb("flag") = "C" Then
                page.AddRT_MM(205, ydel, New RepString(fpTextonormal, "CANCELADA"))
            Else
                page.AddRT_MM(137, ydel, New RepString(fpTextonormal, Format(tb("produtos"), "###,##0.00")))
                page.AddRT_MM(146, ydel, New RepString(fpTextonormal, Format(tb("frete"), "###,##0.00")))
                page.AddRT_MM(155, ydel, New RepString(fpTextonormal, Format(tb("desconto"), "###,##0.00")))
                page.AddRT_MM(164, ydel, New RepString(fpTextonormal, Format(tb("icms"), "###,##0.00")))
                page.AddRT_MM(173, ydel, New RepString(fpTextonormal, Format(tb("icmsST"), "###,##0.00")))
                page.AddRT_MM(183, ydel, New RepString(fpTextonormal, Format(tb("vicmsUfDest"), "###,##0.00")))
                ' A DBNull vFCPSTRet is left out of both the printed row and the sum, while the
                ' other values are used as read.
                If Not IsDBNull(tb("vFCPSTRet")) Then page.AddRT_MM(193, ydel, New RepString(fpTextonormal, Format(tb("vFCPSTRet"), "###,##0.00")))
                page.AddRT_MM(205, ydel, New RepString(fpTextonormal, Format(tb("total"), "###,##0.00")))
                ntotal += tb("total")
                Ticms += tb("icms")
                Ticmsst += tb("icmsst")
                TvicmsUfDest += tb("vicmsUfDest")
                If Not IsDBNull(tb("vFCPSTRet")) Then TvFCPSTRet += tb("vFCPSTRet")
                Tfrete += tb("frete")
                Tprodutos += tb("produtos")
                Tdesconto += tb("desconto")


            End If
            ydel += 3
            ' Rows step 3 mm, and once ydel passes 260 the page is closed with its number and a
            ' new one repeats the heads. Page one has rows at 29, 32 … 260, 78 rows. Later pages
            ' start rows at 16 and run to 259, 82 rows.
            If ydel > 260 Then
                page.AddLT_MM(5, 289, New RepLineMM(pp, 200, 0))
                paginas = paginas + 1
                page.AddCB_MM(197, ydel + 10, New RepString(fpdob, "Página. " & paginas))
                page = New Page(report)
                ydel = 10
                page.AddLT_MM(5, ydel, New RepString(fpTextonormal, "Nota               Emissão       Cliente                                                                                                            Pedido   Cidade                                                    Estado    Produtos       Frete      Desconto         Icms       IcmsST    IcmsUFDest    FCPSTRet           Total"))
                ydel = ydel + 3
                page.AddLT_MM(5, ydel, New RepLineMM(pp, 200, 0))
                ydel = ydel + 3
            End If
        Loop
        ' The totals row sits 6 mm below the last note row, under its own rule, in the same x
        ' positions as the per-row values.
        ydel += 3
        page.AddLT_MM(5, ydel, New RepLineMM(pp, 200, 0))
        ydel += 3
        page.AddRT_MM(205, ydel, New RepString(fpTextonormal, Format(ntotal, "###,##0.00")))
        page.AddRT_MM(137, ydel, New RepString(fpTextonormal, Format(Tprodutos, "###,##0.00")))
        page.AddRT_MM(146, ydel, New RepString(fpTextonormal, Format(Tfrete, "###,##0.00")))
        page.AddRT_MM(155, ydel, New RepString(fpTextonormal, Format(Tdesconto, "###,##0.00")))
        page.AddRT_MM(164, ydel, New RepString(fpTextonormal, Format(Ticms, "###,##0.00")))
        page.AddRT_MM(173, ydel, New RepString(fpTextonormal, Format(Ticmsst, "###,##0.00")))
        page.AddRT_MM(183, ydel, New RepString(fpTextonormal, Format(TvicmsUfDest, "###,##0.00")))
        page.AddRT_MM(193, ydel, New RepString(fpTextonormal, Format(TvFCPSTRet, "###,##0.00")))
        page.AddRT_MM(205, ydel, New RepString(fpTextonormal, Format(ntotal, "###,##0.00")))
        If Conexao_Bco_Dados.State = ConnectionState.Open Then Conexao_Bco_Dados.Close()

        ' If the totals row went past 280 mm, that page is closed, and the final rule and page
        ' number go on a fresh page starting at 6.
        If ydel > 280 Then
            page.AddLT_MM(5, 289, New RepLineMM(pp, 200, 0))
            paginas = paginas + 1
            page.AddCB_MM(197, ydel + 6, New RepString(fpdob, "Página. " & paginas))
            page = New Page(report)
            ydel = 6
        End If

        page.AddLT_MM(5, ydel + 5, New RepLineMM(pp, 200, 0))
        ' The last page is counted here, so the printed number on it equals the number of pages
        ' made.
        paginas = paginas + 1
        page.AddCB_MM(197, 292, New RepString(fpdob, "Página. " & paginas))
        page.AddCB_MM(18, 292, New RepString(fpdob, "Pedido: ABA"))
        Dim NomeArquivo As String
        ' A failure while saving or opening the PDF shows one message, and the cursor is reset
        ' after either outcome.
        Try
            ' The name takes the month of Data1, as verificar's month folder does.
            NomeArquivo = App_Path() & "\NFC-e\XML\ListaFatura-" & Format(Month(Data1.Value), "00") & "-" & Year(Data1.Value) & ".pdf"
            report.Save(NomeArquivo)
            ' Process.Start opens the saved file with whatever program is associated with .pdf
            ' files.
            System.Diagnostics.Process.Start(NomeArquivo)

        Catch except As Exception
            MsgBox("Erro Durante Visualização do relatório, Verificar Instalação do Adobe Reader: " & Err.Description)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads the file into the NFe class. It returns False only when xMotivo differs from the
    ''' authorization text and sCtat also differs from "100"; a match on either returns True. A load
    ''' error shows a message and returns False. No return type is declared, so callers get an
    ''' Object and compare it with False.
    ''' </summary>
    Public Function VerificarXMLAutorizado(ByVal Path As String)
        Dim NotaXml As New NFe
        Try
            If File.Exists(Path) Then
                NotaXml.LoadXml(Path)
                If NotaXml.infProtNFe.xMotivo <> "Autorizado o uso da NF-e" And
                    NotaXml.infProtNFe.sCtat <> "100" Then Return False Else Return True
            Else
                ' Callers in this form test File.Exists before calling, so this message shows only
                ' if the file is gone by the time it is loaded.
                MsgBox("Arquivo não encontrado em: " & Path, MsgBoxStyle.Critical)
                Exit Function
            End If
        Catch ex As Exception
            MsgBox("Erro Localizando Arquivo XML: " & Path & " " & Err.Description)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Loads the NFC-e invoices between Data1 and Data2, newest first, into the grid and styles it.
    ''' The aliases Situação, chave and motivo and the blank XML column are what verificar and
    ''' Button5_Click read and write. The order of the first nine selected columns is what the
    ''' index-based widths below rely on.
    ''' </summary>
    Private Sub Filtrar()
        Cursor = Cursors.WaitCursor
        If TipoBcoDados = "SQL" Then
            MySql = "select   Número,  convert(date,Emissão,103) as Emissão ,clientes.codigocliente as Cliente, Clientes.razaosocial as [Nome] ,Estado as UF,Natureza,format(Totalnota,'0.00') as [Total Nota],"
            MySql = MySql & " flag as [Situação], Pedido,chave,Recibo,status,Motivo,' ' as XML from fatura,clientes "
            ' Rows whose motivo is exactly INUTIL are dropped by the query; verificar separately
            ' skips motivo values that contain it.
            MySql = MySql & " where  fatura.cliente = clientes.codigocliente  and natureza ='NFC-e' and motivo <> 'INUTIL' "
        Else
            MySql = "Select   Número, Format(Emissão,'dd/MM/yyyy') as [Emissão],clientes.codigocliente as Cliente, Clientes.razaosocial as [Nome] ,Estado as UF,Natureza,format(Totalnota,'0.00') as [Total Nota],"
            MySql = MySql & " flag as [Situação], Pedido,chave,Recibo,status,Motivo,' ' as XML from fatura,clientes "
            MySql = MySql & " where  fatura.cliente = clientes.codigocliente and natureza ='NFC-e' and motivo <> 'INUTIL' "
        End If


        If TipoBcoDados = "SQL" Then
            ' between includes both ends of the range; the SQL dates come from ConverteDataSQL as
            ' quoted text.
            MySql = MySql & " And emissão between '" & ConverteDataSQL(Data1.Value) & "' and '" & ConverteDataSQL(Data2.Value) & "' order by emissão desc,número desc "
        Else
            ' The dates are turned to text by the current culture and sliced by position:
            ' characters 4-5, 1-2 and 7-10 are placed as month/day/year inside # delimiters. This
            ' expects a dd/MM/yyyy text form.
            MySql = MySql & " and emissão between #" & Mid(Data1.Value, 4, 2) & "/" & Mid(Data1.Value, 1, 2) & "/" & Mid(Data1.Value, 7, 4) & "# and #" & Mid(Data2.Value, 4, 2) & "/" & Mid(Data2.Value, 1, 2) & "/" & Mid(Data2.Value, 7, 4) & "# order by emissão desc,número desc "
        End If

        Conexao = New OleDbConnection(ConnectionString)
        ' The adapter opens and closes the connection itself during Fill, so Conexao is never
        ' opened here.
        da = New OleDbDataAdapter(MySql, Conexao)
        ds = New DataSet
        da.Fill(ds, "fatura")
        DataGridView1.DataSource = ds.Tables("fatura")

        Dim row As DataGridViewRow
        ' The template row sets a 30-pixel height for the grid's rows, matching the wrap mode set
        ' below.
        row = Me.DataGridView1.RowTemplate
        row.Height = 30
        row.MinimumHeight = 30

        Me.DataGridView1.GridColor = Color.Red
        Me.DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.None
        Me.DataGridView1.BackgroundColor = Color.LightGray
        Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Green
        Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Yellow
        Me.DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.AllowUserToResizeColumns = False
        'zebrado
        Me.DataGridView1.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        ' Indexes 0 to 8 follow the select list: Número, Emissão, Cliente, Nome, UF, Natureza,
        ' Total Nota, Situação, Pedido. Columns 5 to 8 are right aligned below.
        DataGridView1.Columns(0).Width = 60
        DataGridView1.Columns(1).Width = 70
        DataGridView1.Columns(2).Width = 40
        DataGridView1.Columns(3).Width = 250
        DataGridView1.Columns("UF").Width = 30
        DataGridView1.Columns(5).Width = 100
        DataGridView1.Columns(6).Width = 80
        DataGridView1.Columns(7).Width = 60
        DataGridView1.Columns(8).Width = 50
        DataGridView1.Columns("chave").Width = 270
        DataGridView1.Columns("recibo").Width = 100
        DataGridView1.Columns("status").Width = 40
        DataGridView1.Columns("motivo").Width = 200
        DataGridView1.Columns("XML").Width = 200
        DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Conexao = Nothing
        Cursor = Cursors.Default
        DataGridView1.Focus()
    End Sub

    ''' <summary>
    ''' The paths are set before Filtrar and verificar run, because verificar builds every source
    ''' path from PathResposta and pathEvento.
    ''' </summary>
    Private Sub GerenciarXML_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ArquivoIniACBR = PathAcBrNfeMonitor & "\ACBrMonitor.ini"
        PathResposta = PathAcBrNfeMonitor & "\RespostasDanfe\Autorizadas"
        ' verificar looks for the cancellation events in the same answer folder.
        pathEvento = PathResposta

        ' Previous month: in January Month gives 1, so mes becomes 0 and is turned into 12 of the
        ' year before.
        mes = DateAndTime.Month(Today) - 1
        ano = Year(Today)
        If mes < 1 Then
            mes = 12
            ano = ano - 1
        End If
        ' The text is day first and parsed by CDate under the current culture. Data2 becomes the
        ' last day of that month, so the grid opens on one whole month.
        Data1.Value = CDate("01" & "/" & Format(mes, "00") & "/" & ano)
        Data2.Value = Func_Ultimo_Dia_Mes(Data1.Value)
        Label2.Text = ""
        Filtrar()
        ' verificar runs right after the filter, so opening the form already checks the files and,
        ' if none is missing, makes the PDF and starts the tool.
        verificar()
    End Sub
    ''' <summary>
    ''' Goes to the first day of the given month, adds one month and steps back one day, giving 28,
    ''' 29, 30 or 31 as that month has. DateSerial drops any time part of the input.
    ''' </summary>
    Function Func_Ultimo_Dia_Mes(ByVal paramDataX As Date) As Date
        Dim DataRetorno As New Date

        DataRetorno = DateAdd("m", 1, DateSerial(Year(paramDataX), Month(paramDataX), 1))
        DataRetorno = DateAdd("d", -1, DataRetorno)

        Return DataRetorno
    End Function

    ''' <summary>
    ''' Starts the tool with the NF-e argument; no ini setting is written and no file is checked
    ''' first.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If File.Exists(App_Path() & "\compactarpasta.ex") Then
            Shell(App_Path() & "\compactarpasta.ex NF-e", vbNormalFocus)
        Else
            MsgBox("Verificar compactarpasta.ex", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Works only on selected rows and copies their authorized XML into the monthly folder under
    ''' PastaSistema, over a copy already there.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Unlike verificar, the loop does not stop at an empty número and no cancellation event is
        ' copied. Missing or unauthorized files are only marked in the grid, and the closing
        ' message is the same either way.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Selecionar Nota Fiscal.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Contador = 0
        contadorNotas = 0
        Dim contadorErros As Integer = 0
        Dim tempPathXML As String
        Dim chave As String
        Cursor = Cursors.WaitCursor
        ' The folder takes Data1's month like verificar's, but under PastaSistema\Nfe\XML.
        tempPathXML = PastaSistema & "\Nfe\XML\" & Format(Month(Data1.Value), "00") & "-" & Year(Data1.Value) & "\"
        Directory.CreateDirectory(tempPathXML)
        empresas = oempresas.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)

        ' Header records 000, 310, 311 and 312 are appended in this order before any per-note
        ' block. Values are truncated with Mid to the lengths given, and Space adds fixed blank
        ' runs.
        ws_NOTFIS = "000"
        ws_NOTFIS = ws_NOTFIS & Mid(empresas.NomeEmpresa, 1, 35)
        ws_NOTFIS = ws_NOTFIS & Mid(empresas.NomeEmpresa, 1, 35)
        ' Date and time come from the short formats with / and : removed, so their length follows
        ' the current culture's format.
        ws_NOTFIS = ws_NOTFIS & FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "")
        ws_NOTFIS = ws_NOTFIS & FormatDateTime(TimeOfDay, DateFormat.ShortTime).Replace(":", "")
        ws_NOTFIS = ws_NOTFIS & "NOTDDMMHHMMS"
        ws_NOTFIS = ws_NOTFIS & Space(145)
        ws_NOTFIS = ws_NOTFIS & "310"
        ws_NOTFIS = ws_NOTFIS & "NOTFIDDMMHHMMS"
        ws_NOTFIS = ws_NOTFIS & Space(223)
        ws_NOTFIS = ws_NOTFIS & "311"
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.cgc), 1, 14)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.IEstadual), 1, 15)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Endereço & "," & empresas.Numero), 1, 40)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Cidade), 1, 35)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Cep), 1, 9)
        ws_NOTFIS = ws_NOTFIS & "ESTADO=" & Mid(EliminaPontoseBarras(empresas.Estado), 1, 2)
        ws_NOTFIS = ws_NOTFIS & FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "")
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.NomeEmpresa), 1, 40)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Ibge), 1, 2)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Ibge), 1, 10)
        ws_NOTFIS = ws_NOTFIS & Space(67)
        ws_NOTFIS = ws_NOTFIS & "312"
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.cgc), 1, 14)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.IEstadual), 1, 15)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Endereço & "," & empresas.Numero), 1, 40)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Cidade), 1, 35)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Cep), 1, 9)
        ws_NOTFIS = ws_NOTFIS & "ESTADO=" & Mid(EliminaPontoseBarras(empresas.Estado), 1, 2)
        ws_NOTFIS = ws_NOTFIS & FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "")
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.NomeEmpresa), 1, 40)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Ibge), 1, 2)
        ws_NOTFIS = ws_NOTFIS & Mid(EliminaPontoseBarras(empresas.Ibge), 1, 10)
        ws_NOTFIS = ws_NOTFIS & Space(67)

        For Each i In DataGridView1.Rows
            If DataGridView1.Rows(i.index).Selected Then
                chave = DataGridView1.Rows(i.index).Cells("chave").Value.trim
                If System.IO.File.Exists(PathResposta & "\" & chave & "-nfe.xml") = True Then
                    If VerificarXMLAutorizado(PathResposta & "\" & chave & "-nfe.xml") = False Then
                        DataGridView1.Rows(i.index).Cells("XML").Value = "XML não autorizado"
                        DataGridView1.Rows(i.index).DefaultCellStyle.BackColor = Color.Red
                    Else
                        System.IO.File.Copy(PathResposta & "\" & chave & "-nfe.xml", tempPathXML & "\" & chave & "-nfe.xml", True)
                        DataGridView1.Rows(i.index).Cells("XML").Value = "OK"
                        ' Each authorized row appends block 313, then 319, then 333. The only
                        ' note-specific parts are 8 characters of the key from position 37 and
                        ' today's date; the rest is fixed text.
                        ws_NOTFIS = ws_NOTFIS & "313"
                        ws_NOTFIS = ws_NOTFIS & Space(15)
                        ws_NOTFIS = ws_NOTFIS & Space(7)
                        ws_NOTFIS = ws_NOTFIS & "2"
                        ws_NOTFIS = ws_NOTFIS & "2"
                        ws_NOTFIS = ws_NOTFIS & "2"
                        ws_NOTFIS = ws_NOTFIS & "C"
                        ws_NOTFIS = ws_NOTFIS & "001"
                        ws_NOTFIS = ws_NOTFIS & Mid(chave, 37, 8)
                        ws_NOTFIS = ws_NOTFIS & FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "")
                        ws_NOTFIS = ws_NOTFIS & Space(15)
                        ws_NOTFIS = ws_NOTFIS & "CAIXAS         "
                        ws_NOTFIS = ws_NOTFIS & "0000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "0000000"
                        ws_NOTFIS = ws_NOTFIS & "00000"
                        ws_NOTFIS = ws_NOTFIS & "S"
                        ws_NOTFIS = ws_NOTFIS & "S"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & Space(7)
                        ws_NOTFIS = ws_NOTFIS & "N"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "I"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "000000000000000"
                        ws_NOTFIS = ws_NOTFIS & "319"
                        ws_NOTFIS = ws_NOTFIS & Space(15)
                        ws_NOTFIS = ws_NOTFIS & Space(8)
                        ws_NOTFIS = ws_NOTFIS & Space(4)
                        ws_NOTFIS = ws_NOTFIS & Space(44)
                        ws_NOTFIS = ws_NOTFIS & "333"
                        ws_NOTFIS = ws_NOTFIS & Space(4)
                        ws_NOTFIS = ws_NOTFIS & Space(1)
                        ws_NOTFIS = ws_NOTFIS & Space(8)
                        ws_NOTFIS = ws_NOTFIS & Space(4)
                        ws_NOTFIS = ws_NOTFIS & Space(8)
                        ws_NOTFIS = ws_NOTFIS & Space(4)
                        ws_NOTFIS = ws_NOTFIS & Space(15)
                        ws_NOTFIS = ws_NOTFIS & "N"
                        ws_NOTFIS = ws_NOTFIS & Space(10)
                    End If
                    DataGridView1.Refresh()
                    ' A row is counted whenever its source file exists, authorized or not; a
                    ' missing file raises contadorErros instead.
                    contadorNotas = contadorNotas + 1
                Else
                    contadorErros += 1
                    DataGridView1.Rows(i.index).Cells("XML").Value = "Não Encontrado"
                    DataGridView1.Rows(i.index).DefaultCellStyle.BackColor = Color.Red
                End If
            End If
            ' The bounds check keeps the look-ahead inside the row collection when the last row is
            ' reached.
            If i.index + 1 < DataGridView1.RowCount AndAlso Not DataGridView1.Rows(i.index + 1).IsNewRow Then DataGridView1.CurrentCell = DataGridView1.Rows(i.index + 1).Cells(1)
        Next
        Cursor = Cursors.Default
        Label2.Text = "Foram verificados " & contadorNotas & " notas."

        MsgBox("Operação concluída.", vbInformation)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Reloads the grid for the current Data1 and Data2 without checking any files.
        Filtrar()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Runs the check again, e.g. after a missing XML was placed in PathResposta.
        verificar()

    End Sub
End Class
