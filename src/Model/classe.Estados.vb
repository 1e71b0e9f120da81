Namespace Model
    ''' <summary>
    ''' Three Decimal properties, each 0 until assigned, with no logic.
    ''' </summary>
    Public Class Estados
        Public Property Icms As Decimal
        Public Property AliqInterna As Decimal
        Public Property FCP As Decimal

    End Class
End Namespace
