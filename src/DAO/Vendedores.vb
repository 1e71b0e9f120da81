' Looks up a seller by code and returns a Model.Vendedores holding its code and name, or Nothing.
Namespace DAO
Public Class Vendedores
    Public Function consultarVendedorPorCódigo(código As String) As Object
        MySql = "select * from vendedores where código= ?"

        Return Consultar(MySql, código)

    End Function

    Private Function Consultar(mysql As String, código As String) As Object
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        cmd = New OleDb.OleDbCommand(mysql, Conexao)
        Try
            ' The code text is converted with CDbl inside the Try, so "12" binds as 12.0.
            ' Non-numeric text such as "ab" raises an error, which is shown in a message box, and
            ' the method then returns Nothing.
            cmd.Parameters.AddWithValue("?", CDbl(código))

            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                Return AtualizaCampos()
            Else

                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function


    Private Function AtualizaCampos() As Object
        Dim vendedor As New Model.Vendedores
        vendedor.Código = MyDR("código")
        vendedor.Nome = MyDR("nome")

        Return vendedor
    End Function
End Class
End Namespace
