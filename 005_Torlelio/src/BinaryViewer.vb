' Shows a graph object loaded from a file and keeps a one-line annotation in step with the chart
' cursor. The constructor runs the cursor handler once, so the text is filled in before the user
' moves the cursor.
Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums
Public Class BinaryViewer

    Public Sub New(ByVal pathToBinary As String)
        Me.InitializeComponent()
        Me.Pesgo1.PeFunction.LoadObjectFromFile(pathToBinary)

        ' Calls the handler directly so the annotation shows the cursor's starting point right
        ' after loading.
        Pesgo1_PeCursorMoved(Me, EventArgs.Empty)

    End Sub

    Private Sub Pesgo1_PeCursorMoved(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pesgo1.PeCursorMoved

        Try
            ' The X value is an OLE Automation date held as a Double, which is why it goes through
            ' FromOADate below.
            Dim tempdate As Double = Pesgo1.PeData.Xii(Pesgo1.PeUserInterface.Cursor.Subset, Pesgo1.PeUserInterface.Cursor.Point)
            Dim tempvalue As Single = Pesgo1.PeData.Y(Pesgo1.PeUserInterface.Cursor.Subset, Pesgo1.PeUserInterface.Cursor.Point)

            Dim dt As DateTime = DateTime.FromOADate(tempdate)
            ' Picks the annotation table by the cursor's subset, so each subset writes into its
            ' own table.
            Pesgo1.PeAnnotation.Table.Working = Pesgo1.PeUserInterface.Cursor.Subset

            Pesgo1.PeAnnotation.Table.Text(1, 0) = dt.ToString("ddd MMM d, yyyy") & " || " & _
                                                   dt.ToString("hh:mm tt") & " || " & _
                                                   tempvalue.ToString()

            ' Redraws the chart so the new annotation text shows.
            Pesgo1.Refresh()


        Catch ex As Exception

        End Try
    End Sub

End Class
