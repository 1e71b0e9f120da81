Imports System.Reflection
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

' Test helpers: a data folder made from the shipped schema, and the closing of the message boxes that the code shows.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module Ambiente
    Public ReadOnly Pasta As String = App_Path()
    Public Mensagens As New List(Of String)
    ' The answer for a box whose text starts with the key (once); any other box is closed.
    Public Respostas As New Dictionary(Of String, DialogResult)
    Private WithEvents Relogio As New Timer With {.Interval = 100}

    ' Lays out Empresa.mdb, Loja.mdb, SAT.mdb and NFe01.mdb from src/Schema and an empty estoque.ini.
    Sub PrepararDados(Optional ini As String = "")
        For Each banco In {"Empresa", "Loja", "SAT", "NFe01"}
            Dim arquivo = Path.Combine(Pasta, banco & ".mdb")
            File.Delete(arquivo)
            Executar(arquivo, File.ReadAllText(Path.Combine(Pasta, "Schema", banco & ".sql")))
        Next
        Executar(Path.Combine(Pasta, "Empresa.mdb"), "update empresa set bancodedados = '" & Path.Combine(Pasta, "Loja.mdb").Replace("/", "\") & "'")
        File.WriteAllText(Path.Combine(Pasta, "estoque.ini"), ini)
        ArquivoIni = Pasta & "estoque.ini"
        Mensagens.Clear()
        Respostas.Clear()
        mVariaveisConfig.NFCeAtivo = False  ' a new start of the program begins without it
        Relogio.Start()
    End Sub

    ' Runs acao once on the form of type T (of the type named nome, for one the library keeps internal) when it shows.
    Function Quando(Of T As Form)(acao As Action(Of T), Optional nome As String = Nothing) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (nome Is Nothing OrElse x.GetType.Name = nome))
                                If f Is Nothing Then Return
                                tm.Stop()
                                acao(f)
                            End Sub
        tm.Start()
        Return tm
    End Function

    ' A fresh main form started as the program does: the banner, then Caixa.
    Function NovoCaixa() As Global.Caixa.Caixa
        Dim F = Global.Caixa.My.MyProject.Forms
        F.Caixa = Nothing
        F.FrmAbertura.Show()
        F.Caixa.Show()
        Return F.Caixa
    End Function

    ' Runs a method that alvo keeps private (an event handler, or a control's On... method).
    Sub Chamar(alvo As Object, metodo As String, ParamArray args() As Object)
        alvo.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(alvo, args)
    End Sub

    ' Presses a key in alvo's key handler (the main form's KeyDown unless named).
    Sub Tecla(alvo As Object, tecla As Keys, Optional metodo As String = "Caixa_KeyDown")
        Chamar(alvo, metodo, alvo, New KeyEventArgs(tecla))
    End Sub

    ' Runs a button's Click handler (a hidden button too).
    Sub Clicar(alvo As Object, botao As String)
        Chamar(alvo, botao & "_Click", Nothing, EventArgs.Empty)
    End Sub

    Sub Executar(arquivo As String, sql As String)
        Using c As New SqliteConnection("Data Source=" & arquivo)
            c.Open()
            Using cm = c.CreateCommand()
                cm.CommandText = sql
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Function Consultar(banco As String, sql As String) As Object
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Pasta, banco & ".mdb"))
            c.Open()
            Using cm = c.CreateCommand()
                cm.CommandText = sql
                Return cm.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Consultar's value as text ("" for none).
    Function Sel(banco As String, sql As String) As String
        Return Convert.ToString(Consultar(banco, sql))
    End Function

    ' Closes every message box that the code under test opens, keeping its text in Mensagens.
    Private Sub Relogio_Tick(sender As Object, e As EventArgs) Handles Relogio.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim campo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim texto = If(campo?.GetValue(f), f.Text).ToString()
                Mensagens.Add(texto)
                Dim r = Respostas.Keys.FirstOrDefault(Function(k) texto.StartsWith(k))
                If r Is Nothing Then f.Close() Else f.DialogResult = Respostas(r) : Respostas.Remove(r)
            End If
        Next
    End Sub
End Module
