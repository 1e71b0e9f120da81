' Finds a user by id or by login name and maps the first matching row to a Model.usuarios holding
' its id and name.
Namespace DAO
Public Class Usuario
    Public Function ConsultarUsuarioPorCódigo(Código As Integer) As Object
        ' Código is an Integer, so the concatenated text is always a number; for example, 7 gives
        ' idusuario =7.
        MySql = "select * from usuario where idusuario =" & Código
        Return Consultar(MySql)
    End Function
    Public Function ConsultarUsuarioPorNome(Nome As String) As Object
        MySql = "select * from usuario where usuario= ?"
        ' A Nothing name is bound as an empty string.
        Return Consultar(MySql, If(Nome, ""))
    End Function

    Private Function Consultar(mysql As String, ParamArray parametros() As Object) As Object
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        cmd = New OleDb.OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", parametro)
        Next
        Try

            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Only the first row is used. No match returns Nothing, and exceptions propagate to
            ' the caller.
            If MyDR.Read Then
                Return AtualizaCampos()
            Else

                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    Private Function AtualizaCampos() As Object
        Dim usuario As New Model.usuarios
        usuario.idUsuario = MyDR("idUsuario")
        usuario.Nome = MyDR("usuario")

        Return usuario
    End Function
End Class
End Namespace
