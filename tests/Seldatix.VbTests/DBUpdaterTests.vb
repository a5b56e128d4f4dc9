Imports System.Collections.Generic
Imports Seldatix.TestSupport

Public Class DBUpdaterTests
    ''' <summary>
    ''' DBUpdater brings a version-1 database to 36: every table and column of the shipped schema is
    ''' there, each step's version is recorded, and a second run changes nothing.
    ''' </summary>
    <Fact>
    Public Sub RunUpdatesUpgradesVersion1To36()
        ' Columns ignores its path argument and reads TestDatabase.DefaultPath through Query. The
        ' shipped list is taken here, before CreateFrom runs.
        Dim shipped = Columns(TestDatabase.Create())
        TestDatabase.CreateFrom("tests/Seldatix.VbTests/Data/schema_base_v1.sql")

        ' Modal.Run runs RunUpdates and returns a collection that both runs expect to be empty.
        Dim seen = Modal.Run(Sub() Call New DBUpdater.Form1().RunUpdates())
        ' Version 10 finds the sUOM that version 7 added and adds it no second time.
        Assert.Empty(seen)

        Dim upgraded = Columns(TestDatabase.DefaultPath)
        ' Both lists are sorted by table and by column name, so joining them with line feeds
        ' compares whole schemas in one assertion.
        Assert.Equal(String.Join(vbLf, shipped), String.Join(vbLf, upgraded))
        Dim versions = Query("SELECT lDBVersionNumber FROM tblDatabaseVersion ORDER BY lDBVersionNumber")
        Dim numbers As New List(Of Integer)
        For Each row As DataRow In versions.Rows
            numbers.Add(row(0))
        Next
        ' Version 2 is absent: 1 plus 3 through 36 gives 35 rows, the count the second run checks
        ' again.
        Assert.Equal(New Integer() {1, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36}, numbers.ToArray())
        ' Texts joins the first column of each row in query order, so both the order and the
        ' number of seeded lookup rows matter. For example, IDs 4 and 5 must hold exactly those
        ' two labels.
        Assert.Equal("Aegis,DCM,ProMix", Texts("SELECT sControllerType FROM tlkpControllerType WHERE lControllerTypeID >= 5 ORDER BY lControllerTypeID"))
        Assert.Equal("PPP", Texts("SELECT sConnectMethod FROM tlkpConnectMethod WHERE lConnectMethodID = 12"))
        Assert.Equal("Last 7 Days,Last 14 Days", Texts("SELECT sDataHistoryRange FROM tlkpAutoPollHistoryRange WHERE lDataHistoryRangeID IN (4, 5) ORDER BY lDataHistoryRangeID"))
        Assert.Equal("Minutely", Texts("SELECT sRecurType FROM tlkpAutoPollRecurType WHERE lRecurTypeID = 6"))
        Assert.Equal("C,M,R,S,F", Texts("SELECT sTypeID FROM tlkpChannelType ORDER BY lTypeID"))

        ' A second start finds version 36 and runs no step.
        seen = Modal.Run(Sub() Call New DBUpdater.Form1().RunUpdates())
        Assert.Empty(seen)
        ' Still 35 rows, so the second run recorded no version again.
        Assert.Equal(35, Query("SELECT lDBVersionNumber FROM tblDatabaseVersion").Rows.Count)
    End Sub

    ''' <summary>Each table with its column names, sorted, read through dbWrapper.</summary>
    Private Function Columns(ByVal path As String) As List(Of String)
        Dim result As New List(Of String)
        ' sqlite_master lists the tables. sqlite_sequence is SQLite's own autoincrement table and
        ' is left out of both sides.
        For Each table As DataRow In Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name <> 'sqlite_sequence'").Rows
            Dim names As New List(Of String)
            ' Names come from the result's columns and are lower-cased, so case differences
            ' between the two schemas do not count.
            For Each column As DataColumn In Query("SELECT * FROM " & table(0).ToString()).Columns
                names.Add(column.ColumnName.ToLowerInvariant())
            Next
            names.Sort()
            result.Add(table(0).ToString().ToLowerInvariant() & ": " & String.Join(",", names.ToArray()))
        Next
        result.Sort()
        Return result
    End Function

    Private Function Query(ByVal sql As String) As DataTable
        ' Each query opens its own connection to DefaultPath and closes it before returning the
        ' table named t.
        Dim db As New dbWrapper.DataAccessOleDbStyle(TestDatabase.DefaultPath)
        db.NewConnection()
        Dim ds = db.QueryWithDataset(sql, "t")
        db.CloseConnection()
        Return ds.Tables("t")
    End Function

    ''' <summary>
    ''' An empty result gives an empty string, so a missing lookup row fails the comparison.
    ''' </summary>
    Private Function Texts(ByVal sql As String) As String
        Dim values As New List(Of String)
        For Each row As DataRow In Query(sql).Rows
            values.Add(row(0).ToString())
        Next
        Return String.Join(",", values.ToArray())
    End Function
End Class
