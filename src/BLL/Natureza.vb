Namespace BLL

    ''' <summary>
    ''' Has no members, so an instance carries no state or behaviour.
    ''' </summary>
    Public Class Natureza

    End Class

End Namespace
