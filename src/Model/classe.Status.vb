Namespace Model
    ''' <summary>
    ''' A single Integer property, NFCe, which is 0 until assigned.
    ''' </summary>
    Public Class Status
        Public Property NFCe As Integer

    End Class
End Namespace
