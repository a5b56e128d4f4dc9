Imports Seldatix.TestSupport

Public Class FormulaSetupTests
    <Fact>
    Public Sub Smoke()
        Dim seen = Modal.Run(Sub() MsgBox("hello there", MsgBoxStyle.Exclamation, "Formula Setup"))
        Assert.Equal("Formula Setup: hello there", seen(0))
    End Sub
End Class
