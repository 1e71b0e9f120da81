' Stands in for the BllNFe library (builds the NF-e XML and reads the authorisation back from a note's XML).
Imports System.IO

Namespace Global.BllNFe

    Public Class MontarNota
        Private pasta As String

        Public Sub New(appPath As String)
            pasta = appPath
        End Sub

        ' Writes <pasta>\NFE\<chave>-nfe.xml for note número and returns the access key.
        Public Function CriaXmlNfe(número As String) As String
            Dim ini As String = pasta & "\estoque.ini"
            Dim cnpj As String = Right("00000000000000" & WallegNFe.Util.Fu_le_Meuini(ini, "SAT", "CNPJ", 20).Trim, 14)
            Dim chave As String = "33" & Format(Today, "yyMM") & cnpj & "65001" & Right("000000000" & número, 9) & "1" & Right("00000000" & número, 8)
            Dim soma As Integer, peso As Integer = 2
            For i As Integer = chave.Length - 1 To 0 Step -1
                soma += Val(chave(i)) * peso
                peso = If(peso = 9, 2, peso + 1)
            Next
            chave &= If(soma Mod 11 < 2, 0, 11 - soma Mod 11)
            Dim ns As XNamespace = "http://www.portalfiscal.inf.br/nfe"
            Directory.CreateDirectory(pasta & "\NFE")
            Call New XDocument(New XElement(ns + "NFe", New XElement(ns + "infNFe", New XAttribute("Id", "NFe" & chave), New XAttribute("versao", "3.10"),
                New XElement(ns + "ide", New XElement(ns + "cUF", "33"), New XElement(ns + "mod", "65"), New XElement(ns + "serie", "1"), New XElement(ns + "nNF", Val(número)), New XElement(ns + "dhEmi", Now.ToString("yyyy-MM-ddTHH:mm:sszzz"))),
                New XElement(ns + "emit", New XElement(ns + "CNPJ", cnpj))))).Save(pasta & "\NFE\" & chave & "-nfe.xml")
            Return chave
        End Function
    End Class

    Public Class InfProt
        Public xMotivo As String = ""
        Public sCtat As String = ""
    End Class

    Public Class NFe
        Public infProtNFe As New InfProt

        ' Reads the authorisation (protNFe/infProt) of the note XML at path.
        Public Sub LoadXml(path As String)
            Dim inf = XDocument.Load(path).Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "infProt")
            infProtNFe = New InfProt
            If inf Is Nothing Then Exit Sub
            For Each x In inf.Elements
                If x.Name.LocalName = "xMotivo" Then infProtNFe.xMotivo = x.Value
                If x.Name.LocalName = "cStat" Then infProtNFe.sCtat = x.Value
            Next
        End Sub
    End Class

End Namespace
