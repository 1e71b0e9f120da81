Namespace DAO

    Public Class Caixa

        ''' <summary>The till entries of an order, or Nothing when it has none.</summary>
        Public Function ConsultarcaixaPorDocumento(ByVal documento As String) As List(Of Model.Caixa)
            MySql = "select * from caixa where documento = ? order by lançamento"
            Return Consultar(MySql, AddressOf AtualizaCampos, documento)
        End Function

        ''' <summary>Every till entry of one day; data is a date text such as "2026/12/15".</summary>
        Public Function ConsultarCaixaPorRecebimento(ByVal data As String) As List(Of Model.Caixa)
            MySql = "select * from caixa where data = ? order by lançamento"
            Return Consultar(MySql, AddressOf AtualizaCampos, data)
        End Function

        Private Function AtualizaCampos() As Model.Caixa
            Dim Caixa As New Model.Caixa
            Caixa.Recebimento = Campo("Recebimento")
            Caixa.valor = Campo("valor", 0)
            Caixa.lancamento = Campo("lançamento", 0)
            Caixa.Credenciadora = Campo("Credenciadora")
            Caixa.Autorização = Campo("Autorização")
            Return Caixa
        End Function

    End Class

End Namespace
