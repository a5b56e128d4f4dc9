Imports Seldatix.TestSupport
Imports Torlelio.Seldatix

''' <summary>The rules that the formula job (002 FormulaSetup) rests on.</summary>
Public Class FormulaSetupTests

    <Theory>
    <InlineData("(R1_con1+2", "Formula Setup: Parenthesis are mis-matched")>
    <InlineData("R1_con1+*2", "Formula Setup: Operators must be separated with a Parameter Alias or literal value")>
    Public Sub CheckFormulaSyntaxRefusesABadExpression(expression As String, message As String)
        Dim refused As Boolean
        Dim seen = Modal.Run(Sub() refused = New FormulaSetup().CheckFormulaSyntax(expression))
        Assert.True(refused)
        Assert.Equal({message}, seen.ToArray())
    End Sub
End Class
