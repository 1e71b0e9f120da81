Namespace Interfaces
    ''' <summary>
    ''' Declares no members, so code holding an IFuncoesSAT can call nothing through it.
    ''' </summary>
    Public Interface IFuncoesSAT
    End Interface
End Namespace

''' <summary>
''' Each of the four classes implements the empty interface and adds no members.
''' </summary>
Public Class classFuncoesSAT_BemaSAT
    Implements Interfaces.IFuncoesSAT
End Class

Public Class classFuncoesSAT_Sweda
    Implements Interfaces.IFuncoesSAT
End Class

Public Class classFuncoesSAT_Elgin
    Implements Interfaces.IFuncoesSAT
End Class

Public Class ClassFuncoesSAT_Dimep
    Implements Interfaces.IFuncoesSAT
End Class
