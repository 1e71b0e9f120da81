' Stands in for winspool.drv's SetDefaultPrinter / GetDefaultPrinter (the system's default printer name).
Imports System.IO

Module Winspool
    Private ReadOnly ArquivoImpressora As String = AppDomain.CurrentDomain.BaseDirectory & "ImpressoraPadrao.txt"

    ''' <summary>
    ''' Any name is saved and True returned, unlike Windows' SetDefaultPrinter, which fails for a
    ''' printer that is not installed.
    ''' </summary>
    Function SetDefaultPrinter(nome As String) As Boolean
        Try
            File.WriteAllText(ArquivoImpressora, nome)
            Return True
        Catch
            Return False
        End Try
    End Function

    Function GetDefaultPrinter() As String
        If File.Exists(ArquivoImpressora) Then Return File.ReadAllText(ArquivoImpressora).Trim
        Return ""
    End Function
End Module
