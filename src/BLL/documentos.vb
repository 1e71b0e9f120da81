Namespace BLL

    ''' <summary>
    ''' Declares no members, so instances hold no state or operations.
    ''' </summary>
    Public Class documentos

    End Class

End Namespace
