Imports System.Data.OleDb

Namespace DAO

    Public Class Documentos

        ''' <summary>
        ''' Matches descrição exactly and returns the first matching row as a Model.Documentos. It
        ''' returns Nothing when no row matches or the query fails. There is no As clause, so
        ''' callers receive Object and must cast.
        ''' </summary>
        Public Function ConsultarDocumentosPorNome(ByVal Nome As String)

            MySql = "select * from documentos where descrição = ?"
            Return Consultar(MySql, Nome)

        End Function

        ''' <summary>
        ''' Returns every row sorted by descrição. An empty table gives Nothing, not an empty list,
        ''' so callers must test for Nothing before looping.
        ''' </summary>
        Public Function ConsultarDocumentos()

            MySql = "select * from documentos order by descrição "
            Return ConsultarDocumentos(MySql)

        End Function

        ''' <summary>
        ''' OleDb ignores the "?" name and binds values by position, so parametros must be in the
        ''' same order as the ? marks in mysql.
        ''' </summary>
        Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)

            Conexao = New OleDb.OleDbConnection(ConnectionString)

            cmd = New OleDbCommand(mysql, Conexao)

            For Each parametro As Object In parametros
                cmd.Parameters.AddWithValue("?", parametro)
            Next

            Try

                cmd.Connection.Open()

                'Esta etaoa tenta executar o comando dentro um OleDbDataReader
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                'Em caso de algo ser retornado
                If MyDR.Read = True Then

                    'Carrega todos os dados do banco para os campos do Visual Basic
                    Return AtualizaCampos()

                Else

                    'Em caso ao nao encontrar nada
                    Return Nothing

                End If

            Catch exc As Exception

                'Esta etaoa eh executada em casos de erro
                MsgBox("Erro: " & Err.Description)
                ' A failure shows a message and returns Nothing, which is the same result as no
                ' match, so callers cannot tell the two apart.
                Return Nothing

            Finally

                'Esta etaoa eh executada em qualquer caso
                If Conexao.State = ConnectionState.Open Then
                    ' AtualizaCampos has already copied the row into a new object, so closing here
                    ' does not lose the returned values.
                    Conexao.Close()
                End If

            End Try

        End Function

        Private Function ConsultarDocumentos(ByVal mysql As String) As List(Of Model.Documentos)

            Conexao = New OleDb.OleDbConnection(ConnectionString)

            cmd = New OleDbCommand(mysql, Conexao)

            Try

                cmd.Connection.Open()

                'Esta etaoa tenta executar o comando dentro um OleDbDataReader
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                'Em caso de algo ser retornado
                If MyDR.HasRows = True Then

                    ' HasRows has not consumed a row, so the loop below still starts at the first
                    ' record.
                    Dim lista As New List(Of Model.Documentos)

                    While MyDR.Read

                        lista.Add(AtualizaCampos())

                    End While

                    Return lista

                Else

                    'Em caso ao nao encontrar nada
                    Return Nothing

                End If

            Catch exc As Exception

                'Esta etaoa eh executada em casos de erro
                MsgBox("Erro: " & Err.Description)
                Return Nothing

            Finally

                'Esta etaoa eh executada em qualquer caso
                If Conexao.State = ConnectionState.Open Then
                    Conexao.Close()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Reads the row MyDR is currently on, so Read must have returned True first. Each call
        ''' builds a new object, and null columns become "".
        ''' </summary>
        Private Function AtualizaCampos()

            Dim Documentos As New Model.Documentos()

            'Atualiza os docsumentos do objeto com o banco de dados
            If (IsDBNull(MyDR.Item("documento"))) Then

                Documentos.documento = ""

            Else

                Documentos.documento = MyDR.Item("documento")

            End If

            If (IsDBNull(MyDR.Item("descrição"))) Then

                Documentos.descrição = ""

            Else

                Documentos.descrição = MyDR.Item("descrição")

            End If

            If (IsDBNull(MyDR.Item("insererecebimento"))) Then

                Documentos.insererecebimento = ""

            Else

                Documentos.insererecebimento = MyDR.Item("insererecebimento")

            End If

            If (IsDBNull(MyDR.Item("receberpago"))) Then

                Documentos.receberpago = ""

            Else

                Documentos.receberpago = MyDR.Item("receberpago")

            End If

            Return Documentos

        End Function

    End Class

End Namespace
