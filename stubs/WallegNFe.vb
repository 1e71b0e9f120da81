' Stands in for the WallegNFe library (signs and validates the NF-e XML here; SEFAZ, out of reach, answers with a refusal).
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports WallegNFe.Retorno

Namespace Global.WallegNFe

    Public Class Nota
        Public Caminho, NotaId, ConteudoXml As String

        Public Sub New(xmlPath As String)
            Caminho = xmlPath
            ConteudoXml = File.ReadAllText(xmlPath)
        End Sub
    End Class

    Public Class Util
        ' Reads key chave of [secao] from the ini file arquivo ("" when missing).
        Public Shared Function Fu_le_Meuini(arquivo As String, secao As String, chave As String, tamanho As Integer) As String
            Dim s As String = ""
            If Not File.Exists(arquivo) Then Return ""
            For Each l In File.ReadAllLines(arquivo)
                l = l.Trim
                If l.StartsWith("[") Then
                    s = l.Trim("["c, "]"c)
                ElseIf String.Compare(s, secao, True) = 0 AndAlso l.Contains("=") AndAlso String.Compare(l.Split("="c)(0).Trim, chave.Trim, True) = 0 Then
                    Return Left(l.Substring(l.IndexOf("="c) + 1), tamanho)
                End If
            Next
            Return ""
        End Function
    End Class

End Namespace

Namespace Global.WallegNFe.Retorno
    Public Class Recepcao
        Public Recibo As String = ""
    End Class

    Public Class RetRecepcao
        Public Status, Motivo, nProt, Recibo As String
    End Class
End Namespace

Namespace Global.WallegNFe.BuscaNota.Ambiente
    Public Enum TipoAmbiente
        Producao = 1
        Homologacao = 2
    End Enum
End Namespace

Namespace Global.WallegNFe.BuscaNota.Assinatura
    Public Class AssinarNota
        ' Signs infNFe with the certificate (enveloped XMLDSig, RSA-SHA1, as the 3.10 layout asks).
        Public Function assinaNota(n As Nota, cert As X509Certificate2, csc As String, idCsc As String) As Nota
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.LoadXml(n.ConteudoXml)
            Dim inf As XmlElement = doc.GetElementsByTagName("infNFe")(0)
            Dim sx As New SignedXml(doc) With {.SigningKey = cert.PrivateKey}
            Dim ref As New Reference("#" & inf.GetAttribute("Id"))
            ref.AddTransform(New XmlDsigEnvelopedSignatureTransform)
            ref.AddTransform(New XmlDsigC14NTransform)
            sx.AddReference(ref)
            sx.KeyInfo = New KeyInfo
            sx.KeyInfo.AddClause(New KeyInfoX509Data(cert))
            sx.ComputeSignature()
            inf.ParentNode.AppendChild(doc.ImportNode(sx.GetXml, True))
            n.ConteudoXml = doc.OuterXml
            File.WriteAllText(n.Caminho, n.ConteudoXml)
            Return n
        End Function
    End Class
End Namespace

Namespace Global.WallegNFe.BuscaNota.Validacao
    Public Class ValidarNota
        ' True when the note does not pass the schema xsdPath (the errors are shown).
        Public Function validarNota(n As Nota, xsdPath As String) As Boolean
            Dim erros As String = ""
            Try
                Dim cfg As New XmlReaderSettings With {.ValidationType = ValidationType.Schema}
                cfg.Schemas.Add(Nothing, xsdPath)
                AddHandler cfg.ValidationEventHandler, Sub(o, e) erros &= e.Message & vbCrLf
                Using r = XmlReader.Create(New StringReader(n.ConteudoXml), cfg)
                    While r.Read : End While
                End Using
            Catch ex As Exception
                erros &= ex.Message
            End Try
            If erros <> "" Then MsgBox(erros, MsgBoxStyle.Critical)
            Return erros <> ""
        End Function
    End Class
End Namespace

Namespace Global.WallegNFe.BuscaNota.AutorizacaoNFe.Autorizacao
    Public Class EnviarNota
        Public Function Enviar(n As Nota, numero As String, cUF As String, versao As String, cert As X509Certificate2, env As Ambiente.TipoAmbiente) As Recepcao
            Return New Recepcao
        End Function
    End Class

    Public Class RetEnvioNota
        ' No SEFAZ web service is reachable from here: every note is refused.
        Public Function Enviar(recibo As String, cUF As String, versao As String, cert As X509Certificate2, env As Ambiente.TipoAmbiente, n As Nota) As RetRecepcao
            Return New RetRecepcao With {.Status = "108", .Motivo = "Serviço SEFAZ indisponível", .nProt = "", .Recibo = recibo}
        End Function
    End Class
End Namespace

Namespace Global.WallegNFe.BuscaNota.AutorizacaoNFe
    Public Class AtualizaXMLAutorizado
        ' The note wrapped in nfeProc with the authorisation protocol.
        Public Function atualizaXMLAutorizado(n As Nota, versao As String, ret As RetRecepcao) As String
            Return "<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & versao & """>" & n.ConteudoXml.Substring(n.ConteudoXml.IndexOf("<NFe")) &
                "<protNFe versao=""" & versao & """><infProt><chNFe>" & n.NotaId & "</chNFe><nProt>" & ret.nProt & "</nProt><cStat>" & ret.Status & "</cStat><xMotivo>" & ret.Motivo & "</xMotivo></infProt></protNFe></nfeProc>"
        End Function

        Public Sub salvarNotaAutorizada(n As Nota)
            File.WriteAllText(n.Caminho, n.ConteudoXml)
        End Sub
    End Class
End Namespace

Namespace Global.WallegNFe.BuscaNota.Protocolo
End Namespace
Namespace Global.WallegNFe.BuscaNota.Status
End Namespace
Namespace Global.WallegNFe.BuscaNota.NFeValidacoes
End Namespace
