Namespace DAO

    ''' <summary>
    ''' Looks up one customer address, chosen by customer code and address tipo.
    ''' </summary>
    Public Class Endereços

        ''' <summary>The customer's address of the given tipo (1 is the main one).</summary>
        Public Function ConsultarEndereçoPorCódigo(ByVal cliente As String, ByVal tipo As Integer) As Model.Endereços
            ' The values bind by position to the ? marks, so cliente must come before tipo.
            MySql = "select * from endereços where codigocliente = ? and tipo = ?"
            ' The result is the first matching address, or Nothing when the customer has no
            ' address of that tipo.
            Return ConsultarUm(MySql, AddressOf AtualizaCampos, cliente, tipo)
        End Function

        ''' <summary>
        ''' Only the address columns are copied; codigocliente and tipo are not put into the model.
        ''' </summary>
        Private Function AtualizaCampos() As Model.Endereços
            Dim Endereço As New Model.Endereços
            Endereço.Rua = Campo("Rua")
            Endereço.Numero = Campo("Numero")
            Endereço.Complemento = Campo("Complemento")
            Endereço.Bairro = Campo("Bairro")
            Endereço.Cidade = Campo("Cidade")
            Endereço.Estado = Campo("Estado")
            Endereço.CEP = Campo("CEP")
            Endereço.CodMunicípio = Campo("CodMunicípio")
            Return Endereço
        End Function

    End Class

End Namespace
