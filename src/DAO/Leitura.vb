Imports System.Data.OleDb

Namespace DAO

    ''' <summary>
    ''' Steps shared by the DAO classes Pedidos, Caixa, Clientes, Endereços, Produtos, Estados,
    ''' Fatura and ItensNota. Consultar runs mysql on ConnectionString with the values bound by
    ''' position and builds one object per row with AtualizaCampos; no row, or an error after its
    ''' message, gives Nothing. Campo reads a column of the row MyDR is on, a null giving padrão.
    ''' </summary>
    Module Leitura

        Function Consultar(Of T)(ByVal mysql As String, ByVal AtualizaCampos As Func(Of T), ByVal ParamArray parametros() As Object) As List(Of T)

            Conexao = New OleDb.OleDbConnection(ConnectionString)

            cmd = New OleDbCommand(mysql, Conexao)

            For Each parametro As Object In parametros
                cmd.Parameters.AddWithValue("?", parametro)
            Next

            Try

                cmd.Connection.Open()
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                If MyDR.HasRows = False Then Return Nothing

                Dim lista As New List(Of T)
                While MyDR.Read
                    lista.Add(AtualizaCampos())
                End While
                Return lista

            Catch exc As Exception

                MsgBox("Erro: " & Err.Description)
                Return Nothing

            Finally

                If Conexao.State = ConnectionState.Open Then
                    Conexao.Close()
                End If

            End Try

        End Function

        ''' <summary>The first row only, or Nothing.</summary>
        Function ConsultarUm(Of T As Class)(ByVal mysql As String, ByVal AtualizaCampos As Func(Of T), ByVal ParamArray parametros() As Object) As T
            Dim lista As List(Of T) = Consultar(mysql, AtualizaCampos, parametros)
            If lista Is Nothing Then Return Nothing
            Return lista(0)
        End Function

        Function Campo(ByVal nome As String, Optional ByVal padrão As Object = "") As Object
            If IsDBNull(MyDR.Item(nome)) Then Return padrão
            Return MyDR.Item(nome)
        End Function

    End Module

End Namespace
