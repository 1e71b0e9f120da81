Imports System.Reflection
Imports System.Windows.Forms

Public Class RelatoriosTests
    <Fact>
    Sub Experimento()
        PrepararDados()
        Dim t As New Timer With {.Interval = 30}
        Dim log As New List(Of String)
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   log.Add(f.GetType.FullName & "|" & f.Text & "|" & String.Join(",", f.Controls.Cast(Of Control).Select(Function(c) c.GetType.Name & ":" & c.Text)))
                               Next
                           End Sub
        t.Start()
        Dim r = MsgBox("Pergunta?", vbQuestion + vbYesNo)
        log.Add("R=" & r.ToString)
        Dim pd As New PrintDialog With {.UseEXDialog = True}
        Dim fechar As New Timer With {.Interval = 500}
        AddHandler fechar.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If f.GetType.Name <> "MessageBoxForm" Then log.Add("closing " & f.GetType.FullName) : f.Close()
                                    Next
                                End Sub
        fechar.Start()
        Try
            log.Add("PD=" & pd.ShowDialog().ToString)
        Catch ex As Exception
            log.Add("EX " & ex.ToString)
        End Try
        t.Stop() : fechar.Stop()
        File.WriteAllLines("/tmp/trel/exp.txt", log.Distinct)
    End Sub
End Class
