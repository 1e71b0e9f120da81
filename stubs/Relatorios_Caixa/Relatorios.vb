' Stands in for Relatorios_Caixa.exe, the shop's separate reports manager that the till's "Relatórios" button starts when
' [Caixa] Fechamento40Colunas is not "S": only a window saying so; none of the manager's reports.
Imports System.Windows.Forms

Module Relatorios
    Sub Main()
        Dim f As New Form With {.Text = "Relatorios_Caixa - substituto", .ClientSize = New Drawing.Size(460, 80), .StartPosition = FormStartPosition.CenterScreen}
        f.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter,
            .Text = "Substituto do gerenciador de relatórios do Caixa (Relatorios_Caixa.exe)." & vbCrLf & "O programa da loja não está disponível aqui."})
        Application.Run(f)
    End Sub
End Module
