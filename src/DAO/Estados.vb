Namespace DAO

    Public Class Estados

        Public Function ConsultarEstadoPorsigla(ByVal sigla As String) As Model.Estados
            MySql = "select * from estados where sigla = ?"
            ' The result is the first row for the sigla, or Nothing when the sigla is unknown.
            Return ConsultarUm(MySql, AddressOf AtualizaCampos, sigla)
        End Function

        ''' <summary>
        ''' Each of the three rates falls back to 0 when its column is null.
        ''' </summary>
        Private Function AtualizaCampos() As Model.Estados
            Dim Estado As New Model.Estados
            Estado.Icms = Campo("Icms", 0)
            Estado.AliqInterna = Campo("AliqInterna", 0)
            Estado.FCP = Campo("FCP", 0)
            Return Estado
        End Function

    End Class

End Namespace
