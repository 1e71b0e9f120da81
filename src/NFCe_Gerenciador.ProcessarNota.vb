' Takes one NFC-e through four steps against an external monitor that works through files: create,
' sign, validate and send for authorization. Each step clears the response file, writes a command
' line to the input file, polls until a response file appears and passes it to the reader, then
' tests the shared flag ws_ok and the reason in Xmotivo. A failed create step stores the reason in
' pedidos and stops, and a failed sign step only reports and stops. A rejection on sending updates
' fatura and pedidos with the returned data, emails the reason and stops. On authorization the
' same tables are updated, the authorized XML is copied and ImprimirDanfe is called, after a
' prompt if the setting asks for one.
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns any value into text by concatenating it to an empty string, so Nothing becomes an
    ''' empty string instead of a null parameter; every text parameter below goes through it.
    ''' </summary>
    Private Shared Function TextoSql(valor As Object) As String
        Return "" & valor
    End Function

    '-----------------------------------------------------------------------------
    'Pedido ao servidor para Processar a NFCe que esta sendo solicitada pelo PDV
    Sub ProcessarNotaACBR(ws_Nota As String)

        MeuLog.log(String.Format(Now & " - PDV - Processando NFC-e " & ModuloSAT.NumPedido), App_Path() & "LOGCaixa.dat")

        ' ws_ok and ws_erro are shared state, reset here so a result left by an earlier note
        ' cannot pass as this step's result.
        ws_ok = False
        ws_erro = 0

        MeuLog.log(String.Format(Now & " - PDV - Criando arquivo txt " & ModuloSAT.NumPedido), App_Path() & "LOGCaixa.dat")

        Me.Cursor = Cursors.WaitCursor

        ' The response file is cleared before the command is written, so the wait below ends only
        ' on the answer to this command; the loop waits while Dir finds no file at PathSaiNfe.
        Call LimparLog.log(PathSaiNfe)
        ' ws_função names the current step before its response is read, and it is set again before
        ' each later step.
        ws_função = "CriarSefaz"
        ' The command is written as a line into the monitor's input file PathEntNfe, pointing at
        ' the note's text file in the nfe folder under App_Path(), named after ws_Nota.
        MeuLog.log("NFE.CriarNFe(" & App_Path() & "nfe\" & ws_Nota & ".txt)", PathEntNfe)

        ' A one-second pause before the first check gives the monitor time to answer.
        System.Threading.Thread.Sleep(1000)
        ' This blocks the UI thread until the response file appears; after about 100 seconds without
        ' one it gives up, and the step fails with the monitor named as the reason.
        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            ' Contador passes 100 after the 101st one-second sleep, so the wait stops near 101
            ' seconds, and Xmotivo is filled so the failure branch has a reason to show.
            If Contador > 100 Then Xmotivo = "Monitor ACBR Não esta Ativo" : Exit Do
        Loop
        ' The reader gets the note number and the response file, and afterwards ws_ok and Xmotivo
        ' are read as this step's outcome.
        Call LerLogACBR.log(ws_Nota, PathSaiNfe)

        txtMensagens.Text = txtMensagens.Text & " - Criando NFC-e no sefaz..." & vbCrLf

        Me.Show()
        ' When the create step fails, the reason is shown and saved, and the method stops before
        ' any signing.
        If ws_ok = False Then

            Me.Cursor = Cursors.Default
            txtMensagens.Text = txtMensagens.Text & " - " & Xmotivo & vbCrLf
            MsgBox(Xmotivo)
            Me.Refresh()

            'Gravar o motivo da rejeição no BD
            Try
                If Conexao.State = ConnectionState.Closed Then
                    Conexao.Open()
                End If

                MySql = " update pedidos set  Motivo=? where número =?"
                ' OleDb matches the ? placeholders by position, not by name, so parameters must be
                ' added in the same order as they appear in the SQL.
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                ' Motivo keeps only the first 50 characters: a 70-character reason is cut to
                ' characters 1 to 50, and a shorter one is kept whole.
                cmd.Parameters.AddWithValue("@Motivo", TextoSql(Mid(Xmotivo, 1, 50)))
                ' The first entry of ListadePedidos gives the order number, so the list must hold
                ' at least one order.
                cmd.Parameters.AddWithValue("@número", ListadePedidos.Item(0).número)
                cmd.ExecuteNonQuery()

            Catch ex As Exception

                txtMensagens.Text = txtMensagens.Text & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description & vbCrLf
                MsgBox("Erro: " & Err.Description)
                log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LOGCaixa.dat")

            End Try

            Exit Sub
        Else
            If ws_ok = True Then
                MeuLog.log(String.Format(Now & " - PDV - Criado arquivo txt " & ModuloSAT.NumPedido), App_Path() & "LOGCaixa.dat")
            End If
            If ws_ok = False Then

                Me.Cursor = Cursors.Default


                txtMensagens.Text = txtMensagens.Text & " - " & Xmotivo & vbCrLf

                log(Now & " - Erro: " & Xmotivo, App_Path() & "LOGCaixa.dat")
                MeuLog.log(String.Format(Now & " - PDV - Erro ao Crir arquivo txt " & Err.Description & " " & ModuloSAT.NumPedido), App_Path() & "LOGCaixa.dat")
                Me.Refresh()
                Exit Sub
            End If
        End If

        'Assinatura
        MeuLog.log(String.Format(Now & " - PDV - Assinando XML."), App_Path() & "LOGCaixa.dat")
        ' Signing and the later steps find the XML at PathLogs\<ws_chave>-nfe.xml, so ws_chave
        ' must already hold the key when this point is reached.
        ws_função = "Assinar"
        txtMensagens.Text = txtMensagens.Text & " - Assinando XML..." & vbCrLf

        ws_ok = False

        Call LimparLog.log(PathSaiNfe)
        MeuLog.log("NFE.AssinarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml)", PathEntNfe)

        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Xmotivo = "Monitor ACBR Não esta Ativo" : Exit Do
        Loop
        Call LerLogACBR.log(ws_Nota, PathSaiNfe)

        ' A failed signing is reported and logged without touching the database, and the method
        ' stops.
        If ws_ok = False Then
            Me.Cursor = Cursors.Default
            txtMensagens.Text = txtMensagens.Text & " - Erro ao Assinar. " & Xmotivo & vbCrLf
            log(Now & " - Erro ao Assinar.", App_Path() & "LOGCaixa.dat")
            Me.Refresh()
            Exit Sub
        Else
            If ws_ok = True Then
                Me.Refresh()
                MeuLog.log(String.Format(Now & " - PDV - XML Assinado."), App_Path() & "LOGCaixa.dat")
            End If
        End If

        ' Validar
        MeuLog.log(String.Format(Now & " - PDV - Validando XML."), App_Path() & "LOGCaixa.dat")
        Me.Cursor = Cursors.WaitCursor
        ws_função = "Validar"
        txtMensagens.Text = txtMensagens.Text & " - Validando XML.." & vbCrLf
        ws_ok = False

        Call LimparLog.log(PathSaiNfe)
        MeuLog.log("NFE.ValidarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml)", PathEntNfe)

        ' ler arquivo de log
        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Xmotivo = "Monitor ACBR Não esta Ativo" : Exit Do
        Loop
        Call LerLogACBR.log(ws_Nota, PathSaiNfe)

        ' The validation outcome decides only the message shown and whether CPF and Motivo are
        ' stored; both branches go on to sending.
        If ws_ok = False Then
            txtMensagens.Text = txtMensagens.Text & " - Erro ao Validar." & vbCrLf
            log(Now & " - Erro ao Validar.", App_Path() & "LOGCaixa.dat")

        Else
            txtMensagens.Text = txtMensagens.Text & " - Nota Validada." & vbCrLf
            log(Now & " - Nota Validada.", App_Path() & "LOGCaixa.dat")

            'GRAVAR CPF NA TABELA PEDIDOS

            Try
                If Conexao.State = ConnectionState.Closed Then
                    Conexao.Open()
                End If

                ' CPF comes from ws_cpf, and Motivo again keeps at most 50 characters of whatever
                ' the validation response left in Xmotivo.
                MySql = " update pedidos set  CPF=?,Motivo=? where número =?"
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.Parameters.AddWithValue("@CPF", TextoSql(ws_cpf))
                cmd.Parameters.AddWithValue("@Motivo", TextoSql(Mid(Xmotivo, 1, 50)))
                cmd.Parameters.AddWithValue("@número", ListadePedidos.Item(0).número)
                cmd.ExecuteNonQuery()

            Catch ex As Exception

                txtMensagens.Text = txtMensagens.Text & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description & vbCrLf
                MsgBox("Erro: " & Err.Description)
                log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LOGCaixa.dat")

            End Try


        End If

        Me.Refresh()


        'Enviar
        Me.Cursor = Cursors.WaitCursor
        ws_função = "Enviar"
        txtMensagens.Text = txtMensagens.Text & " - Enviando XML para Autorização..." & vbCrLf
        Me.Refresh()
        ws_ok = False
        ' Rejeição is cleared together with ws_ok, so either one, as the reader leaves it, can
        ' send the flow into the rejection branch below.
        Rejeição = False

        MeuLog.log(String.Format(Now & " - PDV - Enviando XML para autorização."), App_Path() & "LOGCaixa.dat")

        Call LimparLog.log(PathSaiNfe)
        ' The send command carries the XML path followed by fixed arguments that are passed
        ' unchanged.
        MeuLog.log("NFE.EnviarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml,1,1,0,1,1)", PathEntNfe)

        ' ler arquivo de log
        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            ' This wait sleeps two seconds per round, so 101 rounds stop it near 202 seconds,
            ' about twice as long as the other steps.
            Threading.Thread.Sleep(2000)
            Contador = Contador + 1
            If Contador > 100 Then Xmotivo = "Monitor ACBR Não esta Ativo" : Exit Do
        Loop
        ' Only part of ws_Nota is passed here: Mid(ws_Nota, 3, 6) takes six characters starting at
        ' the third, so "12345678" gives "345678".
        Call LerLogACBR.log(Mid(ws_Nota, 3, 6), PathSaiNfe)

        Me.Cursor = Cursors.Default

        If Rejeição = True Or ws_ok = False Then
            txtMensagens.Text = txtMensagens.Text & " - NFC-e Rejeitada: " & Xmotivo & vbCrLf

            Me.Refresh()

            MsgBox("Rejeição: " & Xmotivo, MsgBoxStyle.Critical)
            log(Now & " - Nota Fiscal Rejeitada: " & Xmotivo, App_Path() & "LOGCaixa.dat")

            txtMensagens.Text = txtMensagens.Text & " - Atualizando Informações em Fatura(Rejeitada)...." & vbCrLf
            log(Now & " - Atualizando Informações em Fatura(Rejeitada)....", App_Path() & "LOGCaixa.dat")

            ' The shared connection is closed and a new one replaces it before the rejection is
            ' stored.
            Conexao.Close()
            Conexao = New OleDb.OleDbConnection(ConnectionString)

            'Gravar os dados na Tabela Fatura(Rejeitada)
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            Try
                ' The fatura row is matched by note number and the NFC-e nature, and on this path
                ' chave, Recibo, Protocolo and Status are written with one trailing space added.
                MySql = " update fatura set cpf=?, emissão=?,chave =?,Recibo=?,Motivo=?,Protocolo=?,Status=?" &
                    " where número =? and natureza='NFC-e' "

                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.Parameters.AddWithValue("@cpf", TextoSql(ws_cpf))
                ' CStr(Today) gives the date alone, in the machine's short date format, because
                ' Today has no time part.
                cmd.Parameters.AddWithValue("@emissão", CStr(Today))
                cmd.Parameters.AddWithValue("@chave", TextoSql(ws_chave) & " ")
                cmd.Parameters.AddWithValue("@Recibo", TextoSql(Recibo) & " ")
                cmd.Parameters.AddWithValue("@Motivo", TextoSql(Xmotivo))
                cmd.Parameters.AddWithValue("@Protocolo", TextoSql(Protocolo) & " ")
                cmd.Parameters.AddWithValue("@Status", TextoSql(Status) & " ")
                cmd.Parameters.AddWithValue("@número", TextoSql(ws_Nota))
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description & vbCrLf

                log(Now & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description, App_Path() & "LOGCaixa.dat")

            End Try

            Try

                ' The order is marked with cupom '1' and linked to the note through numnota even
                ' on rejection, and faturaemissão takes the first 10 characters of ws_DataEmissão.
                MySql = " update pedidos set CPF=?, chave =?,Motivo=?,numnota=?" &
                    ",faturaemissão=?,cupom='1' where número =?"

                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.Parameters.AddWithValue("@CPF", TextoSql(ws_cpf))
                cmd.Parameters.AddWithValue("@chave", TextoSql(ws_chave) & " ")
                cmd.Parameters.AddWithValue("@Motivo", TextoSql(Mid(Xmotivo, 1, 50)))
                cmd.Parameters.AddWithValue("@numnota", TextoSql(ws_Nota))
                cmd.Parameters.AddWithValue("@faturaemissão", TextoSql(Mid(ws_DataEmissão, 1, 10)))
                cmd.Parameters.AddWithValue("@número", ListadePedidos.Item(0).número)

                cmd.ExecuteNonQuery()

            Catch ex As Exception

                txtMensagens.Text = txtMensagens.Text & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description & vbCrLf
                MsgBox("Erro: " & Err.Description)
                log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LOGCaixa.dat")

            End Try
            Me.Refresh()

            ' The reply values are copied into Fatura so the in-memory record matches what was
            ' just written.
            Fatura.Recibo = Recibo

            Fatura.Motivo = Xmotivo
            Fatura.Protocolo = Protocolo
            Fatura.Status = Status

            ' A notification email with the rejection reason is sent, with empty strings in the
            ' last three arguments.
            Dim sendemail = New Email
            sendemail.EnviaEmail("suporte@empresa.example", Empresa.Fantasia & " - NFC-e com erro", "NFC-e " & Fatura.Número & " com erro: <br><br>" & vbCrLf & vbCrLf & Xmotivo, "", "", "")
            ' The connection is closed before leaving, as the authorized path does at its end.
            Conexao.Close()
            Exit Sub

        End If

        ' The rejection branch has already exited, so ws_ok is True by the time this point is
        ' reached.
        If ws_ok = True Then
            txtMensagens.Text = txtMensagens.Text & " - Nota autorizada..." & vbCrLf
            Me.Show()

            log(Now & " - Nota Autorizada " & Xmotivo, App_Path() & "LOGCaixa.dat")
            Me.Refresh()

        End If

        log(Now & " - Atualizando Informações em Fatura....", App_Path() & "LOGCaixa.dat")

        Conexao.Close()
        Conexao = New OleDb.OleDbConnection(ConnectionString)

        'Gravar os dados na Tabela Fatura
        If Conexao.State = ConnectionState.Closed Then
            Conexao.Open()
        End If

        Try

            ' This is the same update as on the rejection path, but without trailing spaces on
            ' chave, Recibo, Protocolo and Status.
            MySql = " update fatura set cpf=?, emissão=?,chave =?,Recibo=?,Motivo=?,Protocolo=?,Status=?" &
                " where número =? and natureza='NFC-e' "

            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@cpf", TextoSql(ws_cpf))
            cmd.Parameters.AddWithValue("@emissão", CStr(Today))
            cmd.Parameters.AddWithValue("@chave", TextoSql(ws_chave))
            cmd.Parameters.AddWithValue("@Recibo", TextoSql(Recibo))
            cmd.Parameters.AddWithValue("@Motivo", TextoSql(Xmotivo))
            cmd.Parameters.AddWithValue("@Protocolo", TextoSql(Protocolo))
            cmd.Parameters.AddWithValue("@Status", TextoSql(Status))
            cmd.Parameters.AddWithValue("@número", TextoSql(ws_Nota))
            cmd.ExecuteNonQuery()
            txtMensagens.Text = txtMensagens.Text & " - Atualizando informações em fatura..." & vbCrLf
        Catch ex As Exception
            txtMensagens.Text = txtMensagens.Text & " - Erro atualizando informações em Fatura: " & Err.Description & vbCrLf
            MsgBox("Erro: " & Err.Description)
            log(Now & " - Erro Atualizando Informações em Fatura: " & Err.Description, App_Path() & "LOGCaixa.dat")

        End Try

        Try
            ' Unlike fatura above, chave in pedidos still gets a trailing space, and faturaemissão
            ' comes from the first 10 characters of Fatura.Emissão rather than ws_DataEmissão.
            MySql = " update pedidos set CPF=?,chave =?,Motivo=?" &
                ",numnota=?,faturaemissão=?,cupom='1' where número =?"

            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@CPF", TextoSql(ws_cpf))
            cmd.Parameters.AddWithValue("@chave", TextoSql(ws_chave) & " ")
            cmd.Parameters.AddWithValue("@Motivo", TextoSql(Mid(Xmotivo, 1, 50)))
            cmd.Parameters.AddWithValue("@numnota", TextoSql(ws_Nota))
            cmd.Parameters.AddWithValue("@faturaemissão", TextoSql(Mid(Fatura.Emissão, 1, 10)))
            cmd.Parameters.AddWithValue("@número", ListadePedidos.Item(0).número)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LOGCaixa.dat")
        End Try

        Fatura.Recibo = Recibo
        Fatura.Motivo = Xmotivo
        Fatura.Protocolo = Protocolo
        Fatura.Status = Status


        Me.Cursor = Cursors.Default

        ' DoEvents lets the form repaint and handle pending messages before the XML copy and the
        ' printing.
        Application.DoEvents()

        ' The authorized XML is copied only on this path; a rejected note exits before reaching
        ' it.
        Call CopiaXMLAutorizados()

        ' The setting is trimmed and upper-cased, so " s " counts as "S" and brings up the
        ' question; any other value, including an empty one, prints without asking.
        Dim PerguntarImprimir As String = Fu_le_Meuini("SAT", "PerguntarImprimir", 3).Trim.ToUpper

        If PerguntarImprimir = "S" Then

            Dim result As DialogResult
            result = MsgBox("Deseja imprimir NFC-e ?", MsgBoxStyle.Question + vbYesNo)
            If result = DialogResult.Yes Then

                Call ImprimirDanfe()

            End If

        Else
            Call ImprimirDanfe()
        End If

        ' The message box is emptied only on the authorized path, after printing.
        txtMensagens.Text = ""

        ' The connection is closed here as on the rejection path.
        Conexao.Close()

    End Sub


End Class
