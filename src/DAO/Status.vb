' Reads the status table and runs update statements against the main database. Consultar and
' Atualizar each open their own connection and close it in Finally, and both rethrow errors to the
' caller instead of showing them.
Namespace DAO
Public Class Status
    Public Function ConsultarStatus() As Object
        MySql = "select * from status "
        Return Consultar(MySql)
    End Function
    Public Function AtualizarStatus(mysql As String) As Object
        ' The statement is run exactly as given, so the caller supplies the full SQL text. The
        ' result is True only when at least one row was affected.
        Return Atualizar(mysql)
    End Function


    Private Function Consultar(mysql As String) As Object
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        cmd = New OleDb.OleDbCommand(mysql, Conexao)
        Try

            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Only the first row is mapped, and an empty table yields Nothing.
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

    Private Function Atualizar(mysql As String) As Boolean
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        cmd = New OleDb.OleDbCommand(mysql, Conexao)
        Try
            cmd.Connection.Open()
            If cmd.ExecuteNonQuery > 0 Then
                Return True
            Else
                Return False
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
        Dim Retorno As New Model.Status
        ' A null NFCe column is read as 0.
        If IsDBNull(MyDR("NFCe")) Then
            Retorno.NFCe = 0
        Else
            Retorno.NFCe = MyDR("NFCe")
        End If
        Return Retorno
    End Function

End Class
End Namespace
