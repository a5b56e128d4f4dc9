' Saves report pages and report groups to database tables through dbWrapper's
' DataAccessOleDbStyle, building the SQL text for each statement. InsertPageInfo saves a page and
' hands off to UpdatePageInfo when the page already has an ID. Both then sync the page's test and
' formula links: each listed ID that is missing from its link table is inserted, then every link
' not in the list is deleted. Groups are created, renamed and removed separately, and removing a
' page or group also clears its link rows. Each unit of database work opens its own connection,
' and many methods show exceptions in a message box instead of rethrowing them.
Imports dbWrapper

Namespace Seldatix
''' <summary>
''' All members are Shared, so callers use them without creating an instance.
''' </summary>
Public Class ReportMaintenance

  ' ==================================================
  ' Purpose: Write info to database for a Report.
  ' ==================================================
  Public Shared Sub InsertPageInfo(ByRef PageStructure As ReportViewer.ReportPageInfo, ByVal ReportGroupID As Integer)

    ' A positive ReportID marks a page that is already stored, so it is rewritten in place.
    ' ReportGroupID is not used on that path, so an existing page keeps its group.
    If PageStructure.ReportID > 0 Then
      UpdatePageInfo(PageStructure)
      Exit Sub
    End If

    Dim ReportAddSql As String = "INSERT INTO tblReport"
    ReportAddSql += " (lReportTypeID,bActive,dtStartDate,dtEndDate,"
    ReportAddSql += "lReportGroupID,lPageNumber,sMultiYAxes,sYAxesRangeSelect,lYAxesRangeMin,"
    ReportAddSql += "lYAxesRangeMax,sMainTitle,sSubTitle)"
    ReportAddSql += " VALUES("
    ' Numbers are concatenated bare. Dates are wrapped in # delimiters around their default string
    ' form. Text fields have each single quote doubled, so a title such as Tank's flow becomes
    ' 'Tank''s flow' inside the literal.
    ReportAddSql = ReportAddSql & PageStructure.ReportTypeID & ","
    ReportAddSql += "yes,"
    ReportAddSql = ReportAddSql & "#" & PageStructure.StartDate & "#,"
    ReportAddSql = ReportAddSql & "#" & PageStructure.EndDate & "#,"
    ReportAddSql = ReportAddSql & ReportGroupID & ","
    ReportAddSql = ReportAddSql & PageStructure.PageNumber & ","
    ReportAddSql = ReportAddSql & "'" & Replace(PageStructure.MultiYAxes, "'", "''") & "',"
    ReportAddSql = ReportAddSql & "'" & Replace(PageStructure.YAxesRangeSelect, "'", "''") & "',"
    ReportAddSql = ReportAddSql & PageStructure.YAxesRangeMin & ","
    ReportAddSql = ReportAddSql & PageStructure.YAxesRangeMax & ","
    ReportAddSql = ReportAddSql & "'" & Replace(PageStructure.MainTitle, "'", "''") & "',"
    ReportAddSql = ReportAddSql & "'" & Replace(PageStructure.SubTitle, "'", "''") & "')"

    Dim SqlReturnLastId As String
    ' The identity is read on the same connection as the insert, so this query has to run before
    ' CloseConnection.
    SqlReturnLastId = "SELECT @@IDENTITY AS NewReportID FROM tblReport"

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      data2.ExecuteNonQuery(ReportAddSql)

      Dim dsReportID As DataSet
      dsReportID = data2.QueryWithDataset(SqlReturnLastId, "tNewReportID")
      data2.CloseConnection()
      data2 = Nothing

      Dim rowReportID As DataRow
      ' The loop keeps the value from the last row returned. If no row comes back, ReportID keeps
      ' its earlier value. PageStructure is ByRef, so the caller sees the new ID.
      For Each rowReportID In dsReportID.Tables("tNewReportID").Rows
        PageStructure.ReportID = CType(rowReportID("NewReportID"), Integer)
      Next

      'Insert those TestIDs that aren't already in tblReportTest
      InsertTestID(PageStructure.TestIDList, PageStructure.ReportID)
      ' The link sync needs the page ID, so it can only run after the ID has been read back. Tests
      ' are synced first, then formulas.
      InsertFormulaID(PageStructure.FormulaIDList, PageStructure.ReportID)
    Catch x As Exception
      ' If any step fails, the exception text is shown. Statements that already ran stay applied,
      ' and later ones, including the link sync, are skipped.
      MsgBox(x.ToString)
    End Try

  End Sub 'InsertPageInfo

  ''' <summary>
  ''' Rewrites every page column except lReportGroupID, matching on lReportID. If no row has that
  ''' ID, the UPDATE changes nothing but the link sync still runs.
  ''' </summary>
  Public Shared Sub UpdatePageInfo(ByVal PageStructure As ReportViewer.ReportPageInfo)

    Dim ReportUpdateSql As String = "UPDATE tblReport"
    ReportUpdateSql = ReportUpdateSql & " SET lReportTypeID = " & PageStructure.ReportTypeID & ","
    ReportUpdateSql += "bActive = yes,"
    ReportUpdateSql = ReportUpdateSql & "dtStartDate = #" & PageStructure.StartDate & "#,"
    ReportUpdateSql = ReportUpdateSql & "dtEndDate = #" & PageStructure.EndDate & "#,"
    ReportUpdateSql = ReportUpdateSql & "lPageNumber = " & PageStructure.PageNumber & ","
    ReportUpdateSql = ReportUpdateSql & "sMultiYAxes = '" & Replace(PageStructure.MultiYAxes, "'", "''") & "',"
    ReportUpdateSql = ReportUpdateSql & "sYAxesRangeSelect = '" & Replace(PageStructure.YAxesRangeSelect, "'", "''") & "',"
    ReportUpdateSql = ReportUpdateSql & "lYAxesRangeMin = " & PageStructure.YAxesRangeMin & ","
    ReportUpdateSql = ReportUpdateSql & "lYAxesRangeMax = " & PageStructure.YAxesRangeMax & ","
    ReportUpdateSql = ReportUpdateSql & "sMainTitle = '" & Replace(PageStructure.MainTitle, "'", "''") & "',"
    ReportUpdateSql = ReportUpdateSql & "sSubTitle = '" & Replace(PageStructure.SubTitle, "'", "''") & "'"
    ReportUpdateSql = ReportUpdateSql & " WHERE lReportID = " & PageStructure.ReportID

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      data2.ExecuteNonQuery(ReportUpdateSql)
      data2.CloseConnection()
      data2 = Nothing

      'Insert those TestIDs that aren't already in tblReportTest
      InsertTestID(PageStructure.TestIDList, PageStructure.ReportID)
      InsertFormulaID(PageStructure.FormulaIDList, PageStructure.ReportID)
    Catch x As Exception
      MsgBox(x.ToString)
    End Try

  End Sub 'UpdatePageInfo

  ''' <summary>
  ''' Existing links are skipped, so they keep their flag values. New links start with
  ''' bIncludeAlarms and bIncludeLimits set to no. Each existence check opens its own connection
  ''' while data2 stays open.
  ''' </summary>
  Shared Sub InsertTestID(ByVal TestIDList As ArrayList, ByVal ReportID As Integer)
    Dim iCount As Integer
    Dim Sql As String

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()

      ' An empty list inserts nothing, and DeleteSomeTests then deletes every link of the page.
      For iCount = 0 To TestIDList.Count - 1

        Sql = "INSERT INTO tblReportTest"
        Sql += " (lReportID,lTestID,bIncludeAlarms,bIncludeLimits)"
        ' If an item cannot convert to Integer, CInt throws and the Catch below ends the loop.
        ' Links inserted before that point remain, and the delete step is skipped.
        Sql += " VALUES(" & ReportID & "," & CInt(TestIDList(iCount)) & ",no,no)"

        'make sure not already in db
        If Not TestAlreadyExists(TestIDList(iCount), ReportID) Then
          data2.ExecuteNonQuery(Sql)
        End If
      Next

      data2.CloseConnection()
      data2 = Nothing
      'Delete those tests not in list we just did an Insert on
      'just in case user wnants to remove one
      DeleteSomeTests(TestIDList, ReportID)
    Catch x As Exception
      MsgBox(x.ToString)
    End Try

  End Sub

  ''' <summary>
  ''' Same sync as InsertTestID, applied to tblReportFormula and DeleteSomeFormulas.
  ''' </summary>
  Shared Sub InsertFormulaID(ByVal FormulaIDList As ArrayList, ByVal ReportID As Integer)
    Dim iCount As Integer
    Dim Sql As String
    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()

      For iCount = 0 To FormulaIDList.Count - 1
        Sql = "INSERT INTO tblReportFormula"
        Sql += " (lReportID,lFormulaID,bIncludeAlarms,bIncludeLimits)"
        Sql += " VALUES(" & ReportID & "," & CInt(FormulaIDList(iCount)) & ",no,no)"

        'make sure not aleady in db
        If Not FormulaAlreadyExists(FormulaIDList(iCount), ReportID) Then
          data2.ExecuteNonQuery(Sql)
        End If
      Next

      data2.CloseConnection()
      data2 = Nothing
      'Delete those formulas not in list we just did an Insert on
      'just in case user wnants to remove one
      DeleteSomeFormulas(FormulaIDList, ReportID)
    Catch x As Exception
      MsgBox(x.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Returns True when at least one link row matches the formula and page pair. If the query fails,
  ''' it shows the message and returns False, so InsertFormulaID would go on to attempt the insert.
  ''' </summary>
  Public Shared Function FormulaAlreadyExists(ByVal FormulaID As Integer, ByVal ReportID As Integer) As Boolean
    Dim bFormulaAlreadyExists As Boolean = False
    Dim SQL As String = "SELECT lReportFormulaID"
    SQL += " FROM tblReportFormula"
    SQL = SQL & " WHERE lFormulaID = " & FormulaID
    SQL = SQL & " AND lReportID = " & ReportID

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      Dim ds As DataSet = data2.QueryWithDataset(SQL, "tDuplicate")
      data2.CloseConnection()
      data2 = Nothing

      Dim Row As DataRow
      ' The loop only detects whether a row exists: one matching row or several both give True.
      For Each Row In ds.Tables("tDuplicate").Rows
        bFormulaAlreadyExists = True
      Next
    Catch x As Exception
      MsgBox(x.ToString)
    End Try

    Return bFormulaAlreadyExists
  End Function

  ''' <summary>
  ''' Same check as FormulaAlreadyExists, against tblReportTest. A failed query also yields False.
  ''' </summary>
  Public Shared Function TestAlreadyExists(ByVal TestID As Integer, ByVal ReportID As Integer) As Boolean
    Dim bTestAlreadyExists As Boolean = False
    Dim SQL As String = "SELECT lReportTestID"

    SQL += " FROM tblReportTest"
    SQL = SQL & " WHERE lTestID = " & TestID
    SQL = SQL & " AND lReportID = " & ReportID

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      Dim ds As DataSet = data2.QueryWithDataset(SQL, "tDuplicateTest")
      data2.CloseConnection()
      data2 = Nothing

      Dim Row As DataRow
      For Each Row In ds.Tables("tDuplicateTest").Rows
        bTestAlreadyExists = True
      Next
    Catch x As Exception
      MsgBox(x.ToString)
    End Try

    Return bTestAlreadyExists

  End Function

  Public Shared Sub DeleteSomeFormulas(ByVal FormulaIDList As ArrayList, ByVal ReportID As Integer)
    Dim FormulaList As String = String.Empty
    Dim FormulaCount As Integer
    Dim SQL As String

    ' The first item is written without a leading comma. For example, formula IDs 3 and 8 give
    ' "3,8".
    For FormulaCount = 0 To FormulaIDList.Count - 1
      If FormulaCount = 0 Then
        FormulaList = CInt(FormulaIDList(FormulaCount)).ToString()
      Else
        FormulaList += "," & CInt(FormulaIDList(FormulaCount)).ToString()
      End If
    Next

    ' With NOT IN () the statement would not be valid, so an empty list deletes every formula
    ' link of the page instead.
    If FormulaList.Length > 0 Then
      ' With FormulaList "3,8" and ReportID 7, every formula link of page 7 except formulas 3 and
      ' 8 is removed.
      SQL = "DELETE FROM tblReportFormula WHERE lFormulaID NOT IN (" & FormulaList & ") AND lReportID = " & ReportID

      Try
        Dim data2 As New DataAccessOleDbStyle
        data2.NewConnection()
        data2.ExecuteNonQuery(SQL)
        data2.CloseConnection()
        data2 = Nothing
      Catch x As Exception
        MsgBox(x.ToString)
      End Try
    Else
      ' This branch has no Try, so a failure goes to the caller. From InsertFormulaID it lands in
      ' that method's Catch. ReportID is passed as a separate argument for the ? placeholder
      ' rather than concatenated.
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      data2.ExecuteNonQuery("DELETE FROM tblReportFormula WHERE lReportID = ?", ReportID)
      data2.CloseConnection()
    End If

  End Sub

  ''' <summary>
  ''' Same shape as DeleteSomeFormulas, against tblReportTest. The empty case calls DeleteAllTests.
  ''' </summary>
  Public Shared Sub DeleteSomeTests(ByVal TestIDList As ArrayList, ByVal ReportID As Integer)
    Dim TestList As String = String.Empty 'probably "1,4,6" etc
    Dim TestCount As Integer
    Dim SQL As String

    For TestCount = 0 To TestIDList.Count - 1
      If TestCount = 0 Then
        TestList = CInt(TestIDList(TestCount)).ToString()
      Else
        TestList += "," & CInt(TestIDList(TestCount)).ToString()
      End If
    Next

    ' Test IDs 1, 4 and 6 give "1,4,6", so the statement keeps only those three tests linked to
    ' the page.
    If TestList.Length > 0 Then
      SQL = "DELETE FROM tblReportTest WHERE lTestID NOT IN (" & TestList & ") AND lReportID = " & ReportID

      Try
        Dim data2 As New DataAccessOleDbStyle
        data2.NewConnection()
        data2.ExecuteNonQuery(SQL)
        data2.CloseConnection()
        data2 = Nothing
      Catch x As Exception
        MsgBox(x.ToString)
      End Try
    Else
      ' No test is left on the page: every test link of the page goes.
      DeleteAllTests(ReportID)
    End If
  End Sub

  ''' <summary>
  ''' There is no Try here, so failures reach the caller. That is InsertTestID's Catch when called
  ''' through DeleteSomeTests.
  ''' </summary>
  Public Shared Sub DeleteAllTests(ByVal ReportID As Integer)
    Dim SQL As String = "DELETE FROM tblReportTest WHERE lReportID = " & ReportID

    Dim data2 As New DataAccessOleDbStyle
    data2.NewConnection()
    data2.ExecuteNonQuery(SQL)
    data2.CloseConnection()
    data2 = Nothing
  End Sub

  ''' <summary>
  ''' The link rows are matched on lReportID directly, not through tblReport, so they can still be
  ''' removed after the page row is gone. Nothing here catches errors, so a failure leaves the later
  ''' deletes unrun and reaches the caller.
  ''' </summary>
  Public Shared Sub DeleteEntireReportPage(ByVal ReportID As Integer)
    'Delete row in tblReport for this page
    Dim SQLReportPage As String = "DELETE FROM tblReport WHERE lReportID = " & ReportID
    Dim data2 As New DataAccessOleDbStyle
    data2.NewConnection()
    data2.ExecuteNonQuery(SQLReportPage)
    data2.ExecuteNonQuery("DELETE FROM tblReportFormula WHERE lReportID = ?", ReportID)
    data2.CloseConnection()
    data2 = Nothing

    'Delete all tests for this report page
    DeleteAllTests(ReportID)
  End Sub

  ' ==================================================
  ' Purpose: Write info to database for a Report group. 
  '          This is the collection of report pages.
  ' ==================================================
  Public Shared Function InsertReportGroup(ByVal ReportGroupName As String, _
      ByVal ReportGroupNote As String) As Integer

    ' The check runs before Trim, so a name of only spaces passes it. An empty name exits without
    ' assigning a result, so the function returns 0.
    If ReportGroupName.Length <= 0 Then
      MsgBox("Enter a name for the report", _
          MsgBoxStyle.Exclamation, "Save Report")
      Exit Function
    End If

    Dim data2 As New DataAccessOleDbStyle

    ' The name and note are trimmed and passed through CleanSqlString before being placed in
    ' quotes.
    Dim ReportName As String = data2.CleanSqlString(Trim(ReportGroupName))
    Dim ReportNote As String = data2.CleanSqlString(Trim(ReportGroupNote))

    Dim Sql As String = "INSERT INTO tblReportGroup"
    Sql += " (sReportGroupName,sReportGroupNotes)"
    Sql += " VALUES('" & ReportName & "','" & ReportNote & "')"
    data2.NewConnection()
    data2.ExecuteNonQuery(Sql)
    'Get the identity that SQL just created
    Dim SqlLastIdentity As String
    SqlLastIdentity = "SELECT @@IDENTITY AS NewID FROM tblReportGroup"

    Dim dsReportGroupInsert As DataSet
    dsReportGroupInsert = data2.QueryWithDataset(SqlLastIdentity, "tNewID")
    data2.CloseConnection()
    data2 = Nothing

    Dim rowReportNewID As DataRow
    ' The result is set through the function name, and the last row returned wins. This function
    ' has no Try, so any database failure reaches the caller.
    For Each rowReportNewID In dsReportGroupInsert.Tables("tNewID").Rows
      InsertReportGroup = CInt(rowReportNewID("NewID"))
    Next

  End Function

  ''' <summary>
  ''' Rewrites the name and note of the group with the given ID, cleaning both values the same way
  ''' InsertReportGroup does.
  ''' </summary>
  Public Shared Sub UpdateReportGroup(ByVal ReportGroupID As Integer, _
      ByVal ReportGroupName As String, ByVal ReportGroupNote As String)
    Try
      Dim data2 As New DataAccessOleDbStyle

      Dim ReportName As String = data2.CleanSqlString(Trim(ReportGroupName))
      Dim ReportNote As String = data2.CleanSqlString(Trim(ReportGroupNote))

      Dim Sql As String = "UPDATE tblReportGroup"
      Sql += " SET sReportGroupName = "
      Sql = Sql & "'" & ReportName & "',"
      Sql += "sReportGroupNotes = "
      Sql = Sql & "'" & ReportNote & "'"
      Sql = Sql & "WHERE lReportGroupID = " & ReportGroupID
      data2.NewConnection()
      data2.ExecuteNonQuery(Sql)
      data2.CloseConnection()
      data2 = Nothing
    Catch x As Exception
      MsgBox(x.ToString)
    End Try

  End Sub

  Public Shared Sub DeleteReportGroupPages(ByVal ReportGroupID As Integer)
    'Delete the tests in this report page

    Dim SqlTests As String = "DELETE  FROM tblReportTest RT"
    SqlTests += " WHERE RT.lReportID IN"
    SqlTests = SqlTests & "(SELECT R.lReportID FROM tblReport R WHERE R.lReportGroupID = " & ReportGroupID & ")"

    'Delete the report pages of this report group
    Dim SQLReportPage As String = "DELETE FROM tblReport"
    SQLReportPage = SQLReportPage & " WHERE lReportGroupID = " & ReportGroupID

    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      ' The test and formula deletes find their pages through a subquery on tblReport. They
      ' therefore have to run before the tblReport rows of the group are removed, or they would
      ' match nothing.
      data2.ExecuteNonQuery(SqlTests)
      data2.ExecuteNonQuery("DELETE FROM tblReportFormula WHERE lReportID IN (SELECT R.lReportID FROM tblReport R WHERE R.lReportGroupID = ?)", ReportGroupID)
      data2.ExecuteNonQuery(SQLReportPage)
      data2.CloseConnection()
      data2 = Nothing
    Catch x As Exception
      MsgBox(x.ToString)
    End Try
  End Sub

  Public Shared Sub DeleteGroup(ByVal ReportGroupID As Integer)
    Dim SQLReportGroup As String = "DELETE  FROM tblReportGroup"
    SQLReportGroup = SQLReportGroup & " WHERE lReportGroupID = " & ReportGroupID
    Try
      Dim data2 As New DataAccessOleDbStyle
      data2.NewConnection()
      data2.ExecuteNonQuery(SQLReportGroup)
      data2.CloseConnection()
      data2 = Nothing
    Catch x As Exception
      MsgBox(x.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' The pages are found by lReportGroupID in tblReport, not through tblReportGroup, so removing
  ''' the group row first does not stop the page delete. Each call catches its own errors, so the
  ''' pages are still deleted even if the group delete fails.
  ''' </summary>
  Public Shared Sub DeleteGroupEntirely(ByVal ReportGroupID As Integer)
    DeleteGroup(ReportGroupID)
    DeleteReportGroupPages(ReportGroupID)
  End Sub

End Class
End Namespace
