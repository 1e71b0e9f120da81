Namespace DAO

    ''' <summary>
    ''' Reads one customer record from the clientes table.
    ''' </summary>
    Public Class Clientes

        Public Function ConsultarClientePorCódigo(ByVal codigo As String) As Model.Clientes
            MySql = "select * from clientes where codigocliente = ?"
            ' ConsultarUm keeps only the first matching row, and returns Nothing when no customer
            ' has this code.
            Return ConsultarUm(MySql, AddressOf AtualizaCampos, codigo)
        End Function

        ''' <summary>
        ''' Consultar calls this once per row while MyDR sits on that row. Null columns become
        ''' Campo's default text.
        ''' </summary>
        Private Function AtualizaCampos() As Model.Clientes
            Dim Cliente As New Model.Clientes
            Cliente.CgcCpf = Campo("CgcCpf")
            Cliente.RazaoSocial = Campo("RazaoSocial")
            Cliente.Email = Campo("Email")
            Cliente.Pessoa = Campo("Pessoa")
            Cliente.Rg_inscr = Campo("Rg_inscr")
            Return Cliente
        End Function

    End Class

End Namespace
