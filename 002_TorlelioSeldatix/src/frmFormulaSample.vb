' Shows a formula expression beside a grid of the rows its query returns. The constructor runs the
' query at once, and callers read IsEmpty afterwards to learn whether it worked.
Option Strict Off
Option Explicit On 

Partial Public Class frmFormulaSample
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal FormulaQuery As String, ByVal FormulaExpression As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.FormulaQuery = FormulaQuery
        Me.FormulaExpression = FormulaExpression

        ' BuildSample reads both properties, so it must run after they are set.
        Call BuildSample()
    End Sub

    Private Property FormulaQuery() As String
    Private Property FormulaExpression() As String

    Public Property IsEmpty() As Boolean = True

    Private Sub BuildSample()

        lblFormula.Text = FormulaExpression

        Dim DataAccess As New dbWrapper.DataAccessOleDbStyle
        Dim ts As System.Data.DataSet
        Dim sSQL As String = FormulaQuery

        Try
            DataAccess.NewConnection()
            ts = DataAccess.QueryWithDataset(sSQL, "tSample")
            DataAccess.CloseConnection()

            ' If binding the grid below throws, the Catch sets this back to True.
            IsEmpty = False

            DataGrid1.DataSource = ts.Tables(0)
        Catch ex As Exception
            ' Any error from connecting, querying or binding ends up here and is reported as a
            ' syntax problem.
            IsEmpty = True
            MsgBox("The formula expression has encountered an error. Check the expression for valid syntax.", _
            MsgBoxStyle.Exclamation, "Formula Setup")
        End Try

    End Sub


    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Dispose()
    End Sub
End Class
