' Stand-in for the Windows COM control "ScriptControl" (VBScript evaluation), which can't be
' created under Mono. Only the members that the project calls: Language and Eval. Eval works
' out the arithmetic (+ - * / and parentheses) with System.Data.DataTable.Compute; text that
' is not an expression throws, as the COM control does.
<System.Runtime.InteropServices.ProgId("ScriptControl")>
Public Class ScriptControl
    Public Property Language As String

    Public Function Eval(Expression As String) As Object
        Return Convert.ToDouble(New DataTable().Compute(Expression, Nothing))
    End Function
End Class
