Imports Seldatix.TestSupport
Imports Torlelio.Seldatix

''' <summary>The rules that the formula job (002 FormulaSetup) rests on.</summary>
Public Class FormulaSetupTests

    ''' <summary>
    ''' Each case is an expression and the single message its check must show.
    ''' </summary>
    <Theory>
    <InlineData("(R1_con1+2", "Formula Setup: Parenthesis are mis-matched")>
    <InlineData("R1_con1+*2", "Formula Setup: Operators must be separated with a Parameter Alias or literal value")>
    Public Sub CheckFormulaSyntaxRefusesABadExpression(expression As String, message As String)
        ' Set inside the lambda that Modal.Run runs, so the check's result can be read after it.
        Dim refused As Boolean
        Dim seen = Modal.Run(Sub() refused = New FormulaSetup().CheckFormulaSyntax(expression))
        ' True from CheckFormulaSyntax means the expression was refused.
        Assert.True(refused)
        Assert.Equal({message}, seen.ToArray())
    End Sub

    ''' <summary>
    ''' An expression of the chosen tests' aliases passes, and its query joins the tests' readings on
    ''' dtAdded: the sample shows one result for each time both tests have a reading.
    ''' </summary>
    <Fact>
    Public Sub AValidExpressionOfTestAliasesPassesAndJoinsTheTestsOnDtAdded()
        TestDatabase.Create()
        Dim db As New dbWrapper.DataAccessOleDbStyle
        db.NewConnection()
        ' Controller 12 has tests 55 (channel 3) and 56 (channel 4), and controller 1 has test 57
        ' (channel 3); only the 10:00 time has readings from all three.
        For Each statement In {"INSERT INTO tblSystem (lSystemID, sSystemName) VALUES (1, 'Plant')",
                         "INSERT INTO tblController (lControllerID, lSystemID, sControllerName) VALUES (12, 1, 'Tower')",
                         "INSERT INTO tblController (lControllerID, lSystemID, sControllerName) VALUES (1, 1, 'Well')",
                         "INSERT INTO tblTest (lTestID, lControllerID, sTestName, sChannel) VALUES (57, 1, 'Flow', '3')",
                         "INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (57, 3, #1/2/2024 10:00:00 AM#)",
                         "INSERT INTO tblTest (lTestID, lControllerID, sTestName, sChannel) VALUES (55, 12, 'Flow', '3')",
                         "INSERT INTO tblTest (lTestID, lControllerID, sTestName, sChannel) VALUES (56, 12, 'Flow Maximum', '4')",
                         "INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (55, 6, #1/2/2024 10:00:00 AM#)",
                         "INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (56, 2, #1/2/2024 10:00:00 AM#)",
                         "INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (55, 9, #1/2/2024 11:00:00 AM#)"}
            Assert.True(db.ExecuteNonQuery(statement))
        Next
        db.CloseConnection()

        Dim formula As New FormulaSetup()
        formula.AddTest(55)
        formula.AddTest(56)
        ' At 10:00 tests 55 and 56 read 6 and 2, giving (6 + 2) / 2 = 4; at 11:00 only test 55 has
        ' a reading, so the join drops that time.
        formula.FormulaExpression = "(R3_con12+R4max_con12)/R4max_con12"
        ' Starts True, so a check that passes must set it False.
        Dim refused As Boolean = True
        Dim seen = Modal.Run(Sub() refused = formula.CheckFormulaSyntax(formula.FormulaExpression))

        Assert.Empty(seen)
        Assert.False(refused)
        Assert.Contains("FROM (tblTestData AS R3_con12 INNER JOIN tblTestData AS R4max_con12 ON R3_con12.dtAdded=R4max_con12.dtAdded)", formula.FormulaQuery)
        ' The passing check leaves one sample window open, whose grid holds the query's results.
        Dim sample = Application.OpenForms.OfType(Of frmFormulaSample)().Single()
        Dim rows = CType(CType(sample.Controls.Find("DataGrid1", True)(0), DataGrid).DataSource, DataTable).Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal(4.0, CDbl(rows(0)("Result")))
        ' Disposed so the next check's sample window is the only open one.
        sample.Dispose()

        ' R3_con1 (channel 3 on controller 1) is not read inside R3_con12.
        formula = New FormulaSetup()
        formula.AddTest(55)
        formula.AddTest(57)
        formula.FormulaExpression = "R3_con12/R3_con1"
        ' At 10:00 test 55 reads 6 and test 57 reads 3, so the one row is 6 / 3 = 2.
        seen = Modal.Run(Sub() refused = formula.CheckFormulaSyntax(formula.FormulaExpression))
        Assert.Empty(seen)
        Assert.False(refused)
        sample = Application.OpenForms.OfType(Of frmFormulaSample)().Single()
        rows = CType(CType(sample.Controls.Find("DataGrid1", True)(0), DataGrid).DataSource, DataTable).Rows
        Assert.Equal(2.0, CDbl(rows.Cast(Of DataRow)().Single()("Result")))
        sample.Dispose()
    End Sub
End Class
