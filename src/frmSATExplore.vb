Imports System.Data.OleDb

Public Class frmSATExplore

    ' Lists the receipts issued (SAT.mdb, table PedidosSAT), the latest first.
    Private Sub frmSATExplore_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            da = New OleDbDataAdapter("select * from PedidosSAT order by contador desc", ConexaoSAT)
            ds = New DataSet
            da.Fill(ds, "PedidosSAT")
            dgvEmitidos.DataSource = ds.Tables("PedidosSAT")
        Catch ex As Exception
            MsgBox("Erro lendo cupons emitidos. " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' The SAT settings are behind the password dialog, which opens frmConfigSAT.
    Private Sub cmdConfigSAT_Click(sender As Object, e As EventArgs) Handles cmdConfigSAT.Click
        FrmSenha_ConfigSAT.ShowDialog()
    End Sub

    Private Sub cmdFechar_Click(sender As Object, e As EventArgs) Handles cmdFechar.Click
        Me.Close()
    End Sub

End Class
