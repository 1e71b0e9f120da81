' Stands in for the VB6 Printer of Microsoft.VisualBasic.PowerPacks: each document goes to impressoes\<impressora>\<DocumentName>.txt in the program folder.
Imports System.IO

Namespace Global.Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
    Public Class Printer
        Public DocumentName As String
        Public FontName As String
        Public FontBold As Boolean
        ' A impressora é a padrão no momento em que o Printer é criado.
        Private ReadOnly Impressora As String = Global.Caixa.Winspool.GetDefaultPrinter()
        Private ReadOnly Texto As New Text.StringBuilder

        ' Cada chamada é uma linha; TAB(n) leva à coluna n (a partir de 1; na linha seguinte se já passou dela).
        Public Sub Print(ParamArray args() As Object)
            Dim Linha = ""
            For Each a In args
                If TypeOf a Is TabInfo Then
                    Dim c = Math.Max(CType(a, TabInfo).Column, 1S) - 1
                    If Linha.Length > c Then Texto.AppendLine(Linha) : Linha = ""
                    Linha = Linha.PadRight(c)
                Else
                    Linha &= CStr(a)
                End If
            Next
            Texto.AppendLine(Linha)
        End Sub

        Public Sub EndDoc()
            Dim Pasta = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "impressoes", If(Impressora = "", "padrao", Impressora))
            Directory.CreateDirectory(Pasta)
            File.WriteAllText(Path.Combine(Pasta, DocumentName & ".txt"), Texto.ToString)
            Texto.Clear()
        End Sub
    End Class
End Namespace
