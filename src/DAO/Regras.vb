' Looks up tax-situation rules in the NFe database by nature of operation, person type and tax
' situation code, and returns them as Model.Regras objects. ConsultarRegraPorNatureza builds the
' query. Consultar binds the values and reads each row. For every row it calls AtualizaCampos,
' which copies the row MyDR is on into a new rule, so AtualizaCampos only works while Consultar
' has the reader on a row.
Imports Caixa.Model
Imports System.Data.OleDb

Namespace DAO
Public Class Regras
    Public Function ConsultarRegraPorNatureza(Natureza As String, Pessoa As String, CST As String) As Object
        MySql = "select * from sittributaria  where natureza= ? and pessoa = ? and sittributaria= ? order by cfop  "




        ' OleDb binds ? placeholders by position, so the values must stay in the query's order.
        ' CST is trimmed and then given one trailing space, so " 10" becomes "10 " and only rows
        ' stored with that trailing space match.
        Return Consultar(MySql, Trim(Natureza), Pessoa.Trim(), CST.Trim() & " ")

    End Function


    Private Function Consultar(mysql As String, ParamArray parametros() As Object) As Object
        conexaoNfe = New OleDbConnection(ConnectionStringNFe)
        cmd = New OleDb.OleDbCommand(mysql, conexaoNfe)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", parametro)
        Next
        Dim Lista As New List(Of Model.Regras)
        Try

            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' With no rows the result is Nothing rather than an empty list, so callers must test
            ' for Nothing before using it.
            If MyDR.HasRows Then
                While MyDR.Read
                    ws_erro = 0

                    Lista.Add(AtualizaCampos())
                End While
                Return Lista
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' After the message the function ends without a Return, so the caller gets Nothing,
            ' the same result as when no rows are found.
            MsgBox("Erro: " & Err.Description)
        Finally
            If conexaoNfe.State = ConnectionState.Open Then
                conexaoNfe.Close()
            End If
        End Try
    End Function

    Private Function AtualizaCampos() As Object
        Dim Regras As New Model.Regras
        Regras.cfop = MyDR("cfop")
        ' Nullable columns fall back to defaults: 0 for codigoNFE and an empty string for the text
        ' fields.
        If IsDBNull(MyDR("codigoNFE")) Then
            Regras.codigoNFE = 0
        Else
            Regras.codigoNFE = MyDR("codigoNFE")

        End If


        If IsDBNull(MyDR("cofins")) Then
            Regras.cofins = ""
        Else
            Regras.cofins = MyDR("cofins")

        End If
        Regras.compoeTotal = MyDR("compoeTotal")
        Regras.estado = MyDR("estado")
        Regras.natureza = MyDR("natureza")
        Regras.operacaoPropria = MyDR("operacaoPropria")
        Regras.permiteIcms = MyDR("permiteIcms")
        Regras.compoeTotal = MyDR("compoeTotal")
        Regras.pessoa = MyDR("pessoa")
        If IsDBNull(MyDR("pis")) Then
            Regras.pis = ""
        Else
            Regras.pis = MyDR("pis")
        End If
        If IsDBNull(MyDR("regime")) Then
            Regras.sitTribIpi = ""
        Else
            Regras.sitTribIpi = MyDR("regime")
        End If
        If IsDBNull(MyDR("sitTribIpi")) Then
            Regras.sitTribIpi = ""
        Else
            Regras.sitTribIpi = MyDR("sitTribIpi")
        End If

        If IsDBNull(MyDR("sitTributaria")) Then
            Regras.sitTributaria = ""
        Else
            Regras.sitTributaria = MyDR("sitTributaria")
        End If


        If IsDBNull(MyDR("sitTributariaNfe")) Then
            Regras.sitTributariaNfe = ""
        Else
            Regras.sitTributariaNfe = MyDR("sitTributariaNfe")
        End If

        If IsDBNull(MyDR("tipoCofins")) Then
            Regras.tipoCofins = ""
        Else
            Regras.tipoCofins = MyDR("tipoCofins")
        End If
        If IsDBNull(MyDR("tipoPis")) Then
            Regras.tipoPis = ""
        Else
            Regras.tipoPis = MyDR("tipoPis")
        End If

        Return Regras

    End Function
End Class
End Namespace
