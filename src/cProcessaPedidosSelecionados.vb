Imports System.Data.OleDb
Public Class cProcessaPedidosSelecionados

    ''' <summary>
    ''' Joins the selected orders of one customer into the first of the list: the item lines
    ''' (itenspedido) and till entries (caixa) of the others move to it, their items numbered after
    ''' its own, their valor and desconto are added to its header, and their headers are deleted.
    ''' Returns the first order's number.
    ''' </summary>
    Public Function AgrupaPedido(lista As List(Of String)) As String
        Dim Primeiro As String = lista(0)
        Dim cn As New OleDbConnection(ConnectionString)
        Dim Valor, Desconto As Decimal
        Try
            cn.Open()
            For Each Numero As String In lista
                Dim dr As OleDbDataReader = Comando(cn, "select valor, desconto from pedidos where número = ?", Numero).ExecuteReader
                If dr.Read Then
                    Valor += If(IsDBNull(dr("valor")), 0, dr("valor"))
                    Desconto += If(IsDBNull(dr("desconto")), 0, dr("desconto"))
                End If
                If Numero = Primeiro Then Continue For

                Dim Item As Object = Comando(cn, "select max(item) from itenspedido where número = ?", Primeiro).ExecuteScalar
                Comando(cn, "update itenspedido set número = ?, item = item + ? where número = ?", Primeiro, If(IsDBNull(Item), 0, Item), Numero).ExecuteNonQuery()
                Comando(cn, "update caixa set documento = ?, pedidos = ? where documento = ?", Primeiro, Primeiro, Numero).ExecuteNonQuery()
                Comando(cn, "delete from pedidos where número = ?", Numero).ExecuteNonQuery()
            Next
            Comando(cn, "update pedidos set valor = ?, desconto = ? where número = ?", Valor, Desconto, Primeiro).ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro agrupando pedidos. " & ex.Message, MsgBoxStyle.Critical)
        Finally
            If cn.State = ConnectionState.Open Then cn.Close()
        End Try
        Return Primeiro
    End Function

    Private Function Comando(cn As OleDbConnection, Sql As String, ParamArray Parametros() As Object) As OleDbCommand
        Dim cm As New OleDbCommand(Sql, cn)
        For Each Parametro As Object In Parametros
            cm.Parameters.AddWithValue("?", Parametro)
        Next
        Return cm
    End Function

End Class
