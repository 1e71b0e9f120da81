''' <summary>
''' Shared settings live in module fields, mostly as text, plus SimNao, which lets an "S"/"N" string
''' or a Boolean be tested directly in If; PrintManagement picks the report printer.
''' </summary>
Module mVariaveisConfig
    Public BaixaEstoqueCaixa, PerguntarImprimirCFe, SATEcfAtivo, ImpressaoAutoSAT, ImpressaoManualCFe, ImpressaoNaoFiscalDireta As String
    Public ImpressoraFiscalUtl, ImprimeCodBarras, ModuloSATutl, MostraBaixados, PerguntarImprimirNaoFiscal, PerguntarSatAposReceber As String
    Public SelecionarImpressora, TempoAtualizaPedidos, TotalLinhasGrid, VisualizaCupomSAT, VisualizaPedido, VisualizarReimpressão As String
    Public Cab1, Cab2, Cab3, Cab4, Cab5 As String
    Public SATEcfAtivo2 As Boolean
    ' Recebe True ou o texto "S"/"N" da ini; vale como Boolean em If e compara com texto.
    Public NFCeAtivo As SimNao
End Module

Public Structure SimNao
    Private v As String
    Shared Widening Operator CType(s As String) As SimNao
        Return New SimNao With {.v = s}
    End Operator
    Shared Widening Operator CType(b As Boolean) As SimNao
        Return New SimNao With {.v = If(b, "S", "N")}
    End Operator
    ''' <summary>
    ''' Only "S", trimmed and in any case, tests true; a default SimNao holds no text, and Trim
    ''' turns that into "", so it tests false.
    ''' </summary>
    Shared Operator IsTrue(x As SimNao) As Boolean
        Return Trim(x.v).ToUpper = "S"
    End Operator
    Shared Operator IsFalse(x As SimNao) As Boolean
        Return Trim(x.v).ToUpper <> "S"
    End Operator
    ''' <summary>
    ''' These compare the stored text exactly, so " s" and "S" differ here though both test true;
    ''' True converts to "S", so NFCeAtivo = True matches only an exact "S".
    ''' </summary>
    Shared Operator =(a As SimNao, b As SimNao) As Boolean
        Return a.v = b.v
    End Operator
    Shared Operator <>(a As SimNao, b As SimNao) As Boolean
        Return a.v <> b.v
    End Operator
End Structure

Module ModuloSAT
    Public NumPedido As String
End Module

Module mVariaveis_Relatorio_Caixa
    Public PrintManagement As New PrintManagement
End Module

Public Class PrintManagement
    Public ImpressoraRelatorio As String

    ' Impressora dos relatórios: a de [pedido] impressorapadrao, senão a padrão do sistema.
    Sub DefaultPrintReport()
        ImpressoraRelatorio = Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim
        If ImpressoraRelatorio = "" Then ImpressoraRelatorio = GetDefaultPrinter()
    End Sub
End Class
