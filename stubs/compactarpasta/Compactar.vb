' Stands in for compactarpasta.ex: zips the previous month's XML folder named by its argument (NFC-e, NF-e or SAT) into <folder>.zip.
Imports System.IO
Imports System.IO.Compression

Module Compactar
    ' [EnvioXML] of estoque.ini beside the program: ModoEnvio (when no argument) and PastaSistema (NF-e and SAT folders; default this folder).
    Function Ini(chave As String) As String
        Dim arq = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "estoque.ini"), secao = False
        If File.Exists(arq) Then
            For Each l In File.ReadAllLines(arq)
                If l.Trim.StartsWith("[") Then secao = l.Trim.Equals("[EnvioXML]", StringComparison.OrdinalIgnoreCase)
                If secao AndAlso l.Split("="c)(0).Trim.Equals(chave, StringComparison.OrdinalIgnoreCase) Then Return l.Substring(l.IndexOf("="c) + 1).Trim
            Next
        End If
        Return ""
    End Function

    Function Main(args As String()) As Integer
        Dim modo = If(args.Length > 0, args(0), Ini("ModoEnvio")), d = Today.AddMonths(-1)
        Dim baseDir = If(Ini("PastaSistema") = "", AppDomain.CurrentDomain.BaseDirectory, Ini("PastaSistema").Replace("\", "/"))
        Dim sub1 As String
        Select Case modo.ToUpper
            Case "NFC-E" : sub1 = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NFC-e", "XML")
            Case "NF-E" : sub1 = Path.Combine(baseDir, "Nfe", "XML")
            Case "SAT" : sub1 = Path.Combine(baseDir, "SAT", "Autorizadas")
            Case Else
                Console.Error.WriteLine("Modo desconhecido: " & modo)
                Return 1
        End Select
        Dim mes = d.ToString("MM-yyyy"), pasta = Path.Combine(sub1, mes), zip = pasta & ".zip"
        If Not Directory.Exists(pasta) Then
            Console.Error.WriteLine("Pasta não encontrada: " & pasta)
            Return 1
        End If
        If File.Exists(zip) Then File.Delete(zip)
        ZipFile.CreateFromDirectory(pasta, zip)
        ' The month's PDF list (ListaFatura-MM-yyyy.pdf) beside the folder goes in as well.
        Using z = ZipFile.Open(zip, ZipArchiveMode.Update)
            For Each f In Directory.GetFiles(sub1, "*-" & mes & ".pdf")
                z.CreateEntryFromFile(f, Path.GetFileName(f))
            Next
        End Using
        Console.WriteLine(zip)
        Return 0
    End Function
End Module
