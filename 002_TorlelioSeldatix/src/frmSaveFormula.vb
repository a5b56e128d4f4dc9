' Saves a formula from the user's name and notes plus the expression, query, unit of measure and
' tests held in a FormulaSetup. On OK, InsertToDatabase opens one connection and inserts a
' tblFormula row. It then reads back the row's identity and inserts one tblFormulaTestLink row per
' test. Finally it closes the connection and disposes the form.
Imports dbWrapper

Public Class frmSaveFormula

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Only this constructor sets FormulaSetup, which InsertToDatabase reads for the expression,
    ''' query, UOM and tests.
    ''' </summary>
    Public Sub New(ByVal FormulaSetup As FormulaSetup)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.FormulaSetup = FormulaSetup
    End Sub

    Private Property FormulaSetup As FormulaSetup

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.InsertToDatabase()
    End Sub

    ''' <summary>
    ''' Doubling each single quote lets the value sit inside a single-quoted SQL literal: it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub InsertToDatabase()

        Dim da As New DataAccessOleDbStyle()
        da.Verbose = True
        da.Silent = False

        Dim sSQL As String
        Dim FormulaRow As DataRow
        Dim FormulaDataSet As DataSet

        sSQL = "INSERT INTO tblFormula"
        sSQL += " (sFormulaName,sFormulaExpression,sFormulaQuery,sFormulaNotes,sUOM)"
        sSQL += " VALUES"
        sSQL += " ('" + SqlText(Me.txtFormulaName.Text) + "','" + SqlText(Me.FormulaSetup.FormulaExpression) + "',"
        sSQL += "'" + SqlText(Me.FormulaSetup.FormulaQuery) + "','" + SqlText(Me.txtFormulaNotes.Text) + "','" + SqlText(Me.FormulaSetup.UOM) + "');"

        Dim sSqlID As String
        ' @@IDENTITY gives the last identity generated on the current connection. It must
        ' therefore run on the same connection, after the tblFormula insert and before any link
        ' insert.
        sSqlID = "SELECT @@IDENTITY AS NewFormulaID FROM tblFormula"

        Try
            da.NewConnection()

            Dim iRetVal As Boolean = da.ExecuteNonQuery(sSQL)

            If iRetVal Then

                FormulaDataSet = da.QueryWithDataset(sSqlID, "tNewFormulaID")

                Dim iFormulaID As Integer
                ' If several rows come back, the last one wins. With no rows, iFormulaID stays 0
                ' and no links are written.
                For Each FormulaRow In FormulaDataSet.Tables("tNewFormulaID").Rows
                    iFormulaID = CInt(FormulaRow("NewFormulaID"))
                Next

                'Now insert formula test link rows
                If iFormulaID > 0 Then

                    Dim i As Integer
                    ' Inserts one link row per test index, from 0 to TestCount - 1. The result of
                    ' each of these inserts is not checked.
                    For i = 0 To FormulaSetup.TestCount - 1

                        Dim iTestID As Integer
                        iTestID = FormulaSetup.GetTest(i).TestID

                        sSQL = "INSERT INTO tblFormulaTestLink"
                        sSQL += " (lFormulaID,lTestID)"
                        sSQL = sSQL & " VALUES (" & iFormulaID & "," & iTestID & ")"

                        da.ExecuteNonQuery(sSQL)

                    Next

                End If
                FormulaDataSet.Dispose()
            End If

        Catch ex As Exception

            ' Errors are shown rather than rethrown, and the form is still disposed below.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Save Formula")

        Finally
            ' Runs whether the inserts succeeded or threw.
            da.CloseConnection()
        End Try

        ' The form is closed after every save attempt, successful or not.
        Me.Dispose()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel closes the form without writing anything.
        Me.Dispose()
    End Sub
End Class
