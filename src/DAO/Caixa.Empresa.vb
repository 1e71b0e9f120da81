' Looks up a single company record in the Empresa table, by code or by trade name, and returns it
' as a Model.Empresa, or Nothing when no row matches or the query fails. Both public lookups put
' their SQL in MySql and pass one positional value to Consultar. Consultar opens a fresh
' connection on ConnectionStringEmpresa, reads only the first row, and hands off to
' AtualizaCampos. AtualizaCampos reads from the shared MyDR reader, so it only works while that
' reader sits on a row after a successful Read. A message box reports any error, so callers get
' the same Nothing for "not found" and for "failed".
Imports System.Data.OleDb


Namespace DAO

    Public Class Empresa

        Public Function ConsultarEmpresaPorCódigo(ByVal códigodaEmpresa As String)

            ' When several companies share a code, only the first row the reader returns is used.
            MySql = "select * from Empresa where código= ?"
            Return Consultar(MySql, códigodaEmpresa)

        End Function

        Public Function ConsultarEmpresaPorFantasia(ByVal fantasia As String)

            ' Trade names are not forced to be unique here. If two rows match, the caller gets
            ' whichever row the database returns first.
            MySql = "select * from Empresa where fantasia= ?"
            Return Consultar(MySql, fantasia)

        End Function

        ''' <summary>
        ''' OleDb ignores the "?" parameter name and binds values by position. The order of
        ''' parametros must therefore match the order of the "?" marks in mysql. Passing zero values
        ''' is allowed.
        ''' </summary>
        Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)

            ' Each call replaces the shared ConexaoEmpresa and cmd, so a connection object from an
            ' earlier call is no longer reachable through them.
            ConexaoEmpresa = New OleDb.OleDbConnection(ConnectionStringEmpresa)

            cmd = New OleDbCommand(mysql, ConexaoEmpresa)

            For Each parametro As Object In parametros
                cmd.Parameters.AddWithValue("?", parametro)
            Next

            Try

                ' If Open throws, State stays Closed, the Finally block skips Close, and the Catch
                ' returns Nothing.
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
                ' Finally still runs after this Return, and it also runs after the Return of
                ' AtualizaCampos() above. The expression is evaluated first, so every column is
                ' copied out before the connection is closed.
                Return Nothing

            Finally

                'Esta etaoa eh executada em qualquer caso
                If ConexaoEmpresa.State = ConnectionState.Open Then
                    ConexaoEmpresa.Close()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Each column is implicitly converted to String, so a numeric value such as 120 in Numero
        ''' becomes "120". A column missing from the row raises an exception, which Consultar
        ''' catches, and the lookup then returns Nothing.
        ''' </summary>
        Private Function AtualizaCampos()

            Dim Empresa As New Model.Empresa()

            'Atualiza os docsumentos do objeto com o banco de dados
            Empresa.Código = MyDR.Item("código")
            ' Código and Empresa have no DBNull check. A null in either column fails the String
            ' conversion, so the whole lookup returns Nothing.
            Empresa.Empresa = MyDR.Item("Empresa")


            If (IsDBNull(MyDR.Item("cgc"))) Then

                Empresa.cgc = ""

            Else

                Empresa.cgc = MyDR.Item("cgc")

            End If

            If (IsDBNull(MyDR.Item("IEstadual"))) Then

                Empresa.IEstadual = ""

            Else

                Empresa.IEstadual = MyDR.Item("IEstadual")

            End If

            If (IsDBNull(MyDR.Item("Endereço"))) Then

                Empresa.Endereço = ""

            Else

                Empresa.Endereço = MyDR.Item("Endereço")

            End If

            If (IsDBNull(MyDR.Item("Numero"))) Then

                Empresa.Numero = ""

            Else

                Empresa.Numero = MyDR.Item("Numero")

            End If

            If (IsDBNull(MyDR.Item("Bairro"))) Then

                Empresa.Bairro = ""

            Else

                Empresa.Bairro = MyDR.Item("Bairro")

            End If

            If (IsDBNull(MyDR.Item("Cidade"))) Then

                Empresa.Cidade = ""

            Else

                Empresa.Cidade = MyDR.Item("Cidade")

            End If

            If (IsDBNull(MyDR.Item("Estado"))) Then

                Empresa.Estado = ""

            Else

                Empresa.Estado = MyDR.Item("Estado")

            End If

            If (IsDBNull(MyDR.Item("Cep"))) Then

                Empresa.Cep = ""

            Else

                Empresa.Cep = MyDR.Item("Cep")

            End If

            If (IsDBNull(MyDR.Item("Contato"))) Then

                Empresa.Contato = ""

            Else

                Empresa.Contato = MyDR.Item("Contato")

            End If

            If (IsDBNull(MyDR.Item("Fone"))) Then

                Empresa.Fone = ""

            Else

                Empresa.Fone = MyDR.Item("Fone")

            End If

            If (IsDBNull(MyDR.Item("Fax"))) Then

                Empresa.Fax = ""

            Else

                Empresa.Fax = MyDR.Item("Fax")

            End If


            If (IsDBNull(MyDR.Item("EndCobrança"))) Then

                Empresa.EndCobrança = ""

            Else

                Empresa.EndCobrança = MyDR.Item("EndCobrança")

            End If


            If (IsDBNull(MyDR.Item("EndEntrega"))) Then

                Empresa.EndEntrega = ""

            Else

                Empresa.EndEntrega = MyDR.Item("EndEntrega")

            End If

            If (IsDBNull(MyDR.Item("Atualiza_Pedido"))) Then

                ' A null here becomes "N" rather than the empty string the other text columns get.
                Empresa.Atualiza_Pedido = "N"

            Else

                Empresa.Atualiza_Pedido = MyDR.Item("Atualiza_Pedido")

            End If

            If (IsDBNull(MyDR.Item("IBGE"))) Then

                Empresa.Ibge = ""

            Else

                Empresa.Ibge = MyDR.Item("IBGE")

            End If

            If (IsDBNull(MyDR.Item("Fantasia"))) Then

                Empresa.Fantasia = ""

            Else

                Empresa.Fantasia = MyDR.Item("Fantasia")

            End If

            If (IsDBNull(MyDR.Item("CodMunicipio"))) Then

                Empresa.CodMunicipio = ""

            Else

                Empresa.CodMunicipio = MyDR.Item("CodMunicipio")

            End If

            If (IsDBNull(MyDR.Item("Regime"))) Then

                ' A null regime becomes "1", so callers always receive a non-empty value for this
                ' column.
                Empresa.Regime = "1"

            Else

                Empresa.Regime = MyDR.Item("Regime")

            End If


            If (IsDBNull(MyDR.Item("BancoDeDados"))) Then

                ' A null path falls back to emp01.mdb, appended directly to whatever App_Path()
                ' returns with no separator added here.
                Empresa.BancoDeDados = App_Path() & "emp01.mdb"

            Else

                Empresa.BancoDeDados = MyDR.Item("BancoDeDados")

            End If


            If (IsDBNull(MyDR.Item("NomeDoUsuario"))) Then

                Empresa.NomeDoUsuario = ""

            Else

                Empresa.NomeDoUsuario = MyDR.Item("NomeDoUsuario")

            End If

            If (IsDBNull(MyDR.Item("Servidor"))) Then

                Empresa.Servidor = ""

            Else

                Empresa.Servidor = MyDR.Item("Servidor")

            End If

            If (IsDBNull(MyDR.Item("NomeDoBanco"))) Then

                Empresa.NomeDoBanco = ""

            Else

                Empresa.NomeDoBanco = MyDR.Item("NomeDoBanco")

            End If

            If (IsDBNull(MyDR.Item("Usuario"))) Then

                Empresa.Usuario = ""

            Else

                Empresa.Usuario = MyDR.Item("Usuario")

            End If


            If (IsDBNull(MyDR.Item("Senha"))) Then

                ' A null password becomes "", the same as the other connection fields around it.
                Empresa.Senha = ""

            Else

                Empresa.Senha = MyDR.Item("Senha")

            End If


            If (IsDBNull(MyDR.Item("TipoDataSQL"))) Then

                Empresa.TipoDataSQL = ""

            Else

                Empresa.TipoDataSQL = MyDR.Item("TipoDataSQL")

            End If

            If (IsDBNull(MyDR.Item("TipoBcoDados"))) Then

                Empresa.TipoBcoDados = ""

            Else

                Empresa.TipoBcoDados = MyDR.Item("TipoBcoDados")

            End If


            If (IsDBNull(MyDR.Item("porta"))) Then

                Empresa.Porta = ""

            Else

                Empresa.Porta = MyDR.Item("porta")

            End If

            ' NomeEmpresa is the razão social under the name the printing code reads.
            Empresa.NomeEmpresa = Empresa.Empresa

            ' Identificadores is read last, after NomeEmpresa has already been set from Empresa.
            If (IsDBNull(MyDR.Item("Identificadores"))) Then

                Empresa.Identificadores = ""

            Else

                Empresa.Identificadores = MyDR.Item("Identificadores")

            End If

            Return Empresa

        End Function

    End Class


End Namespace
