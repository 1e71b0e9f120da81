' Stands in for the Report.NET PDF library (Root.Reports): the members GerenciarXML uses, written as a plain PDF with the standard fonts.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Global.Root.Reports

    Public Class PdfFormatter
    End Class

    Public Class Report
        Friend Pages As New List(Of Page), Imagens As New List(Of String)
        Friend Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

        ''' <summary>
        ''' The formatter is ignored and Save always writes the PDF itself; in Report.NET the
        ''' formatter given here is what produces the output.
        ''' </summary>
        Public Sub New(f As PdfFormatter)
        End Sub

        Public Sub Save(arquivo As String)
            Dim n0 = 7 + Imagens.Count
            Dim res = "<< /Font << /F1 3 0 R /F2 4 0 R /F3 5 0 R /F4 6 0 R >> /XObject <<" & String.Join("", Imagens.Select(Function(f, i) " /Im" & i & " " & (7 + i) & " 0 R")) & " >> >>"
            Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Count " & Pages.Count & " /Kids [" & String.Join(" ", Pages.Select(Function(p, i) (n0 + 2 * i) & " 0 R")) & "] >>"}
            For Each f In FontProp.Nomes
                objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /" & f & " /Encoding /WinAnsiEncoding >>")
            Next
            For Each f In Imagens
                Dim d = File.ReadAllBytes(f)
                Using b = Image.FromFile(f)
                    objs.Add("<< /Type /XObject /Subtype /Image /Width " & b.Width & " /Height " & b.Height & " /ColorSpace /" & If((b.Flags And Imaging.ImageFlags.ColorSpaceGray) <> 0, "DeviceGray", "DeviceRGB") &
                             " /BitsPerComponent 8 /Filter /DCTDecode /Length " & d.Length & " >>" & vbLf & "stream" & vbLf & Latin1.GetString(d) & vbLf & "endstream")
                End Using
            Next
            For i = 0 To Pages.Count - 1
                Dim c = Pages(i).Conteudo.ToString
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595.28 841.89] /Resources " & res & " /Contents " & (n0 + 2 * i + 1) & " 0 R >>")
                objs.Add("<< /Length " & c.Length & " >>" & vbLf & "stream" & vbLf & c & vbLf & "endstream")
            Next
            Dim s As New StringBuilder("%PDF-1.4" & vbLf), x As New List(Of Integer)
            For i = 0 To objs.Count - 1
                x.Add(s.Length)
                s.Append(i + 1 & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xr = s.Length
            s.Append("xref" & vbLf & "0 " & objs.Count + 1 & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In x
                s.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            s.Append("trailer" & vbLf & "<< /Size " & objs.Count + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xr & vbLf & "%%EOF" & vbLf)
            File.WriteAllText(arquivo, s.ToString, Latin1)
        End Sub
    End Class

    ' Positions in mm from the top left of an A4 page; LT = left-top, RT = right-top, CB = centre-bottom.
    Public Class Page
        Friend Conteudo As New StringBuilder, r As Report

        Public Sub New(rep As Report)
            r = rep
            r.Pages.Add(Me)
        End Sub

        Public Sub AddCB_MM(y As Double, o As RepObj)
            AddCB_MM(105, y, o)
        End Sub

        Public Sub AddCB_MM(x As Double, y As Double, o As RepObj)
            Conteudo.Append(o.Pdf(r, x, y, 0.5, 1))
        End Sub

        Public Sub AddLT_MM(x As Double, y As Double, o As RepObj)
            Conteudo.Append(o.Pdf(r, x, y, 0, 0))
        End Sub

        Public Sub AddRT_MM(x As Double, y As Double, o As RepObj)
            Conteudo.Append(o.Pdf(r, x, y, 1, 0))
        End Sub
    End Class

    Public Class FontDef
        Public Enum StandardFont
            Courier
            Helvetica
        End Enum
        Friend Courier As Boolean

        ' Any other font name (Arial and the rest) is drawn in Helvetica.
        Public Sub New(r As Report, nome As String)
        End Sub

        Public Sub New(r As Report, f As StandardFont)
            Courier = f = StandardFont.Courier
        End Sub
    End Class

    Public Class FontProp
        Friend Shared ReadOnly Nomes As String() = {"Helvetica", "Helvetica-Bold", "Courier", "Courier-Bold"}
        ' Helvetica widths (1/1000 em) of the characters 32 to 126.
        Private Shared ReadOnly Larg As Integer() = ("278 278 355 556 556 889 667 191 333 333 389 584 278 333 278 278 556 556 556 556 556 556 556 556 556 556 278 278 584 584 584 556 1015 " &
            "667 667 722 722 667 611 778 722 278 500 667 556 833 722 778 667 778 722 667 611 722 667 944 667 667 611 278 278 278 469 556 333 " &
            "556 556 500 556 556 278 556 556 222 222 500 222 833 556 556 556 556 333 500 278 556 500 722 500 500 500 334 260 334 584").Split(" "c).Select(Function(v) CInt(v)).ToArray
        Friend fd As FontDef, pt As Double
        Public bBold As Boolean

        Friend Function Fonte() As String
            Return "/F" & (If(fd.Courier, 3, 1) + If(bBold, 1, 0))
        End Function

        Friend Function Largura(t As String) As Double
            Return t.Sum(Function(c) If(fd.Courier, 600, If(AscW(c) >= 32 And AscW(c) <= 126, Larg(AscW(c) - 32), 556))) * pt / 1000
        End Function
    End Class

    Public Class FontPropMM
        Inherits FontProp

        Public Sub New(f As FontDef, mm As Double)
            fd = f
            pt = mm * 72 / 25.4
        End Sub
    End Class

    Public Class PenPropMM
        Friend w As Double, c As Color

        Public Sub New(r As Report, mm As Double, cor As Color)
            w = mm * 72 / 25.4
            c = cor
        End Sub
    End Class

    Public MustInherit Class RepObj
        Friend Shared Function N(v As Double) As String
            Return v.ToString("0.##", CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function Pt(mm As Double) As Double
            Return mm * 72 / 25.4
        End Function

        ' x, y in mm; ax = 0 left, 0.5 centre, 1 right; ay = 0 top, 1 bottom.
        Friend MustOverride Function Pdf(r As Report, x As Double, y As Double, ax As Double, ay As Double) As String
    End Class

    Public Class RepString
        Inherits RepObj
        Private f As FontProp, t As String

        Public Sub New(fp As FontProp, texto As Object)
            f = fp
            t = CStr(texto)
        End Sub

        Friend Overrides Function Pdf(r As Report, x As Double, y As Double, ax As Double, ay As Double) As String
            Return "BT " & f.Fonte & " " & N(f.pt) & " Tf " & N(Pt(x) - ax * f.Largura(t)) & " " & N(841.89 - Pt(y) - (1 - ay) * 0.75 * f.pt) & " Td (" &
                t.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj ET" & vbLf
        End Function
    End Class

    Public Class RepLineMM
        Inherits RepObj
        Private p As PenPropMM, dx, dy As Double

        Public Sub New(pp As PenPropMM, dxMM As Double, dyMM As Double)
            p = pp
            dx = dxMM
            dy = dyMM
        End Sub

        Friend Overrides Function Pdf(r As Report, x As Double, y As Double, ax As Double, ay As Double) As String
            x -= ax * dx
            y -= ay * dy
            Return N(p.c.R / 255) & " " & N(p.c.G / 255) & " " & N(p.c.B / 255) & " RG " & N(p.w) & " w " & N(Pt(x)) & " " & N(841.89 - Pt(y)) & " m " &
                N(Pt(x + dx)) & " " & N(841.89 - Pt(y + dy)) & " l S" & vbLf
        End Function
    End Class

    ' JPEG files only (embedded as they are).
    Public Class RepImageMM
        Inherits RepObj
        Private f As String, w, h As Double

        Public Sub New(arquivo As String, wMM As Double, hMM As Double)
            f = arquivo
            w = wMM
            h = hMM
        End Sub

        Friend Overrides Function Pdf(r As Report, x As Double, y As Double, ax As Double, ay As Double) As String
            r.Imagens.Add(f)
            Return "q " & N(Pt(w)) & " 0 0 " & N(Pt(h)) & " " & N(Pt(x - ax * w)) & " " & N(841.89 - Pt(y + (1 - ay) * h)) & " cm /Im" & r.Imagens.Count - 1 & " Do Q" & vbLf
        End Function
    End Class

End Namespace
