Imports System.IO

''' <summary>
''' SAT variant of GerenciarXML: lists the CF-e XMLs of the month folder under PastaSistema
''' (SAT\Autorizadas\MM-yyyy, where ImprimirSATACBR files them), checks each one and hands the
''' month to compactarpasta.ex.
''' </summary>
Public Class GerenciarXML_SAT
    Dim pasta As String

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub GerenciarXML_SAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The previous month; DateSerial turns month 0 into December of the year before.
        Data1.Value = DateSerial(Year(Today), Month(Today) - 1, 1)
        Data2.Value = GerenciarXML.Func_Ultimo_Dia_Mes(Data1.Value)
        Label2.Text = ""
        Filtrar()
        verificar()
    End Sub

    Private Sub Filtrar()
        Cursor = Cursors.WaitCursor
        pasta = PastaSistema & "\SAT\Autorizadas\" & Format(Month(Data1.Value), "00") & "-" & Year(Data1.Value)
        Label2.Text = pasta
        Dim t As New DataTable
        For Each c In {"Arquivo", "Chave", "Emissão", "Valor", "XML"}
            t.Columns.Add(c)
        Next
        If Directory.Exists(pasta) Then
            For Each f In Directory.GetFiles(pasta, "AD*")
                t.Rows.Add(Path.GetFileName(f))
            Next
        End If
        DataGridView1.DataSource = t
        DataGridView1.Columns("Arquivo").Width = 330
        DataGridView1.Columns("Chave").Width = 330
        DataGridView1.Columns("XML").Width = 200
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A file that does not read as a CF-e (infCFe with its Id) is marked red and stops the
    ''' compression, as a missing XML does in GerenciarXML.
    ''' </summary>
    Private Sub verificar()
        If DataGridView1.RowCount = 0 Then
            MsgBox("Nenhum XML do SAT em " & pasta, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim contadorErros As Integer = 0
        Cursor = Cursors.WaitCursor
        For Each i As DataGridViewRow In DataGridView1.Rows
            If i.IsNewRow Then Exit For
            Try
                Dim inf = XDocument.Parse(File.ReadAllText(pasta & "\" & i.Cells("Arquivo").Value)).Descendants.First(Function(x) x.Name.LocalName = "infCFe")
                i.Cells("Chave").Value = inf.Attribute("Id").Value
                i.Cells("Emissão").Value = inf.Descendants.First(Function(x) x.Name.LocalName = "dEmi").Value
                i.Cells("Valor").Value = inf.Descendants.First(Function(x) x.Name.LocalName = "vCFe").Value
                i.Cells("XML").Value = "OK"
            Catch ex As Exception
                contadorErros += 1
                i.Cells("XML").Value = "XML inválido"
                i.DefaultCellStyle.BackColor = Color.Red
            End Try
        Next
        Cursor = Cursors.Default
        If contadorErros > 0 Then
            MsgBox("Atenção!! " & contadorErros & " XMLs do SAT inválidos, verificar pendência e tentar novamente.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If File.Exists(App_Path() & "\compactarpasta.ex") Then
            EscreveIni("EnvioXML", "ModoEnvio", "SAT")
            EscreveIni("EnvioXML", "PastaSistema", PastaSistema)
            Shell(App_Path() & "\compactarpasta.ex SAT", vbNormalFocus)
        Else
            MsgBox("Verificar compactarpasta.ex", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Filtrar()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        verificar()
    End Sub
End Class
