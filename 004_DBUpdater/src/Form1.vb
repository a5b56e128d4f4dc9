''' <summary>
''' Brings an existing database schema forward in numbered steps and records each completed step as
''' a row in tblDatabaseVersion. When the form loads, RunUpdates reads the highest recorded version
''' once. It then calls, in ascending order, every VersionN function whose number is above that
''' value. Each step opens a connection on the shared db wrapper, runs its SQL in sequence, closes
''' the connection and calls UpdateVersionTable to append its number. The steps catch exceptions
''' from their SQL and show them in a message box, so a failed statement does not stop later steps
''' from being tried in the same run, and the form disposes itself once RunUpdates returns.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The single data-access object used by every method in the class. Each step calls
    ''' NewConnection before its statements and CloseConnection after them, so each step works on a
    ''' connection it opened itself. FormulaHasUOM also switches its Silent property around a probe
    ''' query.
    ''' </summary>
    Public db As New dbWrapper.DataAccessOleDbStyle

    ''' <summary>
    ''' Chooses which steps to run from one reading of the stored version. It returns an Integer but
    ''' never assigns one, so callers get 0, and the real outcome is what was written to the
    ''' database.
    ''' </summary>
    Public Function RunUpdates() As Integer
        Dim iCurVersion As Integer
        Dim iRow As DataRow
        Dim iTable As DataSet

        Dim iSql As String

        ' MAX gives the newest step applied because UpdateVersionTable adds a new row for each
        ' step instead of overwriting a single row.
        iSql = "SELECT MAX(lDBVersionNumber) As VerNum FROM tblDatabaseVersion"

        Try
            ' The connection is closed straight after the read because every step opens and closes
            ' its own.
            db.NewConnection()
            iTable = db.QueryWithDataset(iSql, "tVersion")
            db.CloseConnection()
            ' The aggregate query yields one row, so this loop body runs once. If
            ' tblDatabaseVersion has no rows, MAX is null, and converting DBNull to Integer
            ' throws. Control then goes to the Catch below and no step runs.
            For Each iRow In iTable.Tables("tVersion").Rows
                iCurVersion = iRow("VerNum")
            Next
            iTable.Dispose()

            ' Every test below compares against the value read once above and is not re-read after
            ' each step. For example, a stored version of 10 runs Version11 through Version36 in
            ' this order, and a step whose SQL failed and was caught does not stop the rest. Keep
            ' the tests in ascending order, because later steps change tables that earlier ones
            ' create; for example, Version29 adds a row to the lookup table that Version3 creates.
            If (iCurVersion < 2) Then
                Version2()
            End If
            If (iCurVersion < 3) Then
                Version3()
            End If
            If (iCurVersion < 4) Then
                Version4()
            End If
            If (iCurVersion < 5) Then
                Version5()
            End If
            If (iCurVersion < 6) Then
                Version6()
            End If
            If (iCurVersion < 7) Then
                Version7()
            End If
            If (iCurVersion < 8) Then
                Version8()
            End If
            If (iCurVersion < 9) Then
                Version9()
            End If
            If (iCurVersion < 10) Then
                Version10()
            End If
            If (iCurVersion < 11) Then
                Version11()
            End If
            If (iCurVersion < 12) Then
                Version12()
            End If
            If (iCurVersion < 13) Then
                Version13()
            End If
            If (iCurVersion < 14) Then
                Version14()
            End If
            If (iCurVersion < 15) Then
                Version15()
            End If
            If (iCurVersion < 16) Then
                Version16()
            End If
            If (iCurVersion < 17) Then
                Version17()
            End If
            If (iCurVersion < 18) Then
                Version18()
            End If
            If (iCurVersion < 19) Then
                Version19()
            End If
            If (iCurVersion < 20) Then
                Version20()
            End If
            If (iCurVersion < 21) Then
                Version21()
            End If
            If (iCurVersion < 22) Then
                Version22()
            End If
            If (iCurVersion < 23) Then
                Version23()
            End If
            If (iCurVersion < 24) Then
                Version24()
            End If
            If (iCurVersion < 25) Then
                Version25()
            End If
            If (iCurVersion < 26) Then
                Version26()
            End If
            If (iCurVersion < 27) Then
                Version27()
            End If
            If (iCurVersion < 28) Then
                Version28()
            End If
            If (iCurVersion < 29) Then
                Version29()
            End If
            If (iCurVersion < 30) Then
                Version30()
            End If
            If (iCurVersion < 31) Then
                Version31()
            End If
            If (iCurVersion < 32) Then
                Version32()
            End If
            If (iCurVersion < 33) Then
                Version33()
            End If
            If (iCurVersion < 34) Then
                Version34()
            End If
            If (iCurVersion < 35) Then
                Version35()
            End If
            If (iCurVersion < 36) Then
                Version36()
            End If

        Catch ex As Exception
            ' Reached when the version read fails or when an exception escapes a step, such as one
            ' thrown by FormulaHasUOM inside Version10. All steps after that point are skipped for
            ' this run.
            MsgBox("An error occurred trying to update the database", MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    ''' <summary>
    ''' Has no statements and writes no version row. With a stored version of 1, RunUpdates calls
    ''' it, it returns at once, and Version3 runs next.
    ''' </summary>
    Public Function Version2() As Boolean

    End Function

    ''' <summary>
    ''' Adds a type column to tblTest and creates the channel-type lookup table with ids 1 to 4.
    ''' Version29 later adds id 5 to the same table.
    ''' </summary>
    Public Function Version3() As Boolean
        Dim iSqlAddCol As String
        Dim iSqlUpdateCol As String
        Dim iSqlCreateTable As String
        Dim iSqlInsert1 As String
        Dim iSqlInsert2 As String
        Dim iSqlInsert3 As String
        Dim iSqlInsert4 As String
        Dim iResult As Boolean

        iSqlAddCol = "ALTER TABLE tblTest ADD COLUMN lTypeID INT NOT NULL;"
        ' Fills any existing rows that still hold null in the new column, so every test row ends
        ' up with type 0.
        iSqlUpdateCol = "UPDATE tblTest SET lTypeID = 0 WHERE lTypeID IS NULL;"
        ' The table is created without a primary key, so nothing in the table itself rejects a
        ' second row with the same lTypeID.
        iSqlCreateTable = "CREATE TABLE tlkpChannelType (lTypeID INT NOT NULL, sTypeID TEXT(1), sTypeDescription TEXT(25));"
        iSqlInsert1 = "INSERT INTO tlkpChannelType (lTypeID, sTypeID, sTypeDescription) VALUES (1, 'C', 'Contact');"
        iSqlInsert2 = "INSERT INTO tlkpChannelType (lTypeID, sTypeID, sTypeDescription) VALUES (2, 'M', 'Water Meter');"
        iSqlInsert3 = "INSERT INTO tlkpChannelType (lTypeID, sTypeID, sTypeDescription) VALUES (3, 'R', 'Relay');"
        iSqlInsert4 = "INSERT INTO tlkpChannelType (lTypeID, sTypeID, sTypeDescription) VALUES (4, 'S', 'Sensor');"

        ' The statements run one after another; the first one that throws skips the rest and goes
        ' to the message box.
        Try
            db.NewConnection()
            db.ExecuteNonQuery(iSqlAddCol)
            db.ExecuteNonQuery(iSqlUpdateCol)
            db.ExecuteNonQuery(iSqlCreateTable)
            db.ExecuteNonQuery(iSqlInsert1)
            db.ExecuteNonQuery(iSqlInsert2)
            db.ExecuteNonQuery(iSqlInsert3)
            db.ExecuteNonQuery(iSqlInsert4)
            db.CloseConnection()
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version 3", MsgBoxStyle.Critical, "Database Update Error!")
        Finally
            ' This runs in Finally, so version 3 is recorded whether or not the statements
            ' succeeded, and RunUpdates will not try this step again on a later run. From Version4
            ' on, the version row is written only on the success path.
            UpdateVersionTable(3)
        End Try
    End Function

    ''' <summary>
    ''' Moves every existing report into its own report group. It first adds the new report columns
    ''' and creates the new tables, then makes one group row per report and links the report to it,
    ''' and only then drops the old report-name column.
    ''' </summary>
    Public Function Version4() As Boolean
        Dim iSqlAddFields1 As String
        Dim iSqlCreateTable1 As String
        Dim iSqlCreateTable2 As String
        Dim iSqlCreateTable3 As String
        Dim iSqlCreateTable4 As String
        Dim iSqlGetReports As String
        Dim iSqlUpdate As String
        Dim iSqlInsert As String
        Dim iResult As Boolean
        Dim iRow As DataRow
        Dim iDataSet As DataSet
        Dim iRow2 As DataRow
        Dim iDataSet2 As DataSet

        ' One ALTER adds all eight columns, so the loop below can set lReportGroupID and
        ' lPageNumber on every report it links.
        iSqlAddFields1 = "ALTER TABLE tblReport ADD lReportGroupID integer,lPageNumber SMALLINT,sMultiYAxes VARCHAR(15),sYAxesRangeSelect VARCHAR(15),lYAxesRangeMin SINGLE,lYAxesRangeMax SINGLE,sMainTitle VARCHAR(255),sSubTitle VARCHAR(255);"
        ' The group id is AUTOINCREMENT, so the inserts below give no id. The loop reads the new
        ' id back with MAX straight after each insert.
        iSqlCreateTable1 = "CREATE TABLE tblReportGroup(lReportGroupID AUTOINCREMENT,sReportGroupName VARCHAR(100) NOT NULL,dtStartDate Datetime,dtEndDate Datetime,sReportGroupNotes VARCHAR(255),lDateSpanID SMALLINT,PRIMARY KEY (lReportGroupID));"
        iSqlGetReports = "SELECT * FROM tblReport ORDER BY lReportID"
        iSqlCreateTable2 = "CREATE TABLE tblEMailConfig(lEMailConfigID AUTOINCREMENT,sSMTPServerAddress VARCHAR(50) NOT NULL,sEMailAddress VARCHAR(50) NOT NULL,sUserName VARCHAR(50) NOT NULL,sPassword VARCHAR(50) NOT NULL,bEnabled YESNO,PRIMARY KEY (lEMailConfigID))"
        iSqlCreateTable3 = "CREATE TABLE tblEMailLink(lControllerID INTEGER,lEMailUserID INTEGER,lEMailConfigID INTEGER,bConnectionStatus YESNO,bAlarms YESNO,bHistory YESNO,bEnabled YESNO,PRIMARY KEY (lControllerID, lEMailUSerID))"
        iSqlCreateTable4 = "CREATE TABLE tblEMailUsers(lEMailUserID AUTOINCREMENT,sFirstName VARCHAR(25),sLastName VARCHAR(25),sEMailAddress VARCHAR(50),bEnabled YESNO,PRIMARY KEY (lEMailUserID))"

        Try
            db.NewConnection()
            db.ExecuteNonQuery(iSqlAddFields1)
            db.ExecuteNonQuery(iSqlCreateTable1)
            db.ExecuteNonQuery(iSqlCreateTable4)
            db.ExecuteNonQuery(iSqlCreateTable3)
            db.ExecuteNonQuery(iSqlCreateTable2)
            ' The reports are loaded into a DataSet ordered by lReportID, so groups are created in
            ' the same order as the reports.
            iDataSet = db.QueryWithDataset(iSqlGetReports, "tReports")
            For Each iRow In iDataSet.Tables("tReports").Rows
                ' Appending "" turns a DBNull field into an empty string, and doubling every
                ' single quote keeps the text inside the SQL literal. For example, a report named
                ' Tank's A is written as 'Tank''s A'.
                iSqlInsert = "INSERT INTO tblReportGroup (sReportGroupName,sReportGroupNotes) VALUES('" & Replace(iRow.Item("sReportName") & "", "'", "''") & "','" & Replace(iRow.Item("sNotes") & "", "'", "''") & "')"
                db.ExecuteNonQuery(iSqlInsert)
                ' The id of the group just inserted is taken as the highest id in the table. This
                ' works because each insert is followed at once by this read, with nothing else
                ' inserted in between. For example, if the table held ids up to 4 before, report 7
                ' gets group 5.
                iDataSet2 = db.QueryWithDataset("SELECT MAX(lReportGroupID) AS NewID FROM tblReportGroup", "tID")
                For Each iRow2 In iDataSet2.Tables("tID").Rows
                    ' Each migrated report is keyed by its own lReportID and gets the new group
                    ' id, page 0 and report type 1.
                    db.ExecuteNonQuery("UPDATE tblReport SET lReportGroupID = " & iRow2.Item("NewID") & ",lPageNumber = 0,lReportTypeID = 1 WHERE lReportID = " & iRow.Item("lReportID"))
                Next
            Next
            ' The name column is dropped only after every group row has been built from it.
            db.ExecuteNonQuery("ALTER TABLE tblReport DROP sReportName")
            db.CloseConnection()
            ' This is inside the Try, so version 4 is written only when every statement above
            ' succeeded.
            UpdateVersionTable(4)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version 4", MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    ''' <summary>
    ''' Creates the LiveView tables and their object-type lookup, and adds an email flag to the
    ''' controller alarm list. The statements are collected in a list and then run in order by
    ''' index.
    ''' </summary>
    Public Function Version5() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iSql As New ArrayList

        iSql.Add("ALTER TABLE tblControllerAlarmList ADD bEmailOut YESNO;")
        ' Existing alarm rows get false in the new column instead of staying null.
        iSql.Add("UPDATE tblControllerAlarmList SET bEmailOut = false;")
        iSql.Add("CREATE TABLE tblLiveView(lLiveViewID AUTOINCREMENT,sLiveViewGUID VARCHAR(36) NOT NULL,sName VARCHAR(50) NOT NULL,sDescription VARCHAR(255),sAddedBy VARCHAR(50),dtAdded DATETIME,sPassword VARCHAR(50),bLocked YESNO,bDeleted YESNO,PRIMARY KEY(lLiveViewID));")
        iSql.Add("CREATE TABLE tblLV_LCComData(lObjectID AUTOINCREMENT,lLiveViewID INTEGER,lControlArrayID INTEGER,XPosition INTEGER,YPosition INTEGER,Length INTEGER,Width INTEGER,lObjectType INTEGER,ImageName VARCHAR(255),Remarks VARCHAR(255),bDeleted YESNO,PRIMARY KEY(lObjectID));")
        iSql.Add("CREATE TABLE tblLV_ActiveSymbol(lObjectID INTEGER,sChannel VARCHAR(2),bDeleted YESNO,PRIMARY KEY(lObjectID));")
        iSql.Add("CREATE TABLE tblLV_ActiveText(lObjectID INTEGER,sChannel VARCHAR(2),sTextColor VARCHAR(10),lTextSize INTEGER,bDeleted YESNO,PRIMARY KEY(lObjectID));")
        iSql.Add("CREATE TABLE tblLV_CalcText(lCalcTextID AUTOINCREMENT,lObjectID INTEGER,sFormula VARCHAR(255),dtStart DATETIME,dtEnd DATETIME,bDeleted YESNO,PRIMARY KEY(lCalcTextID));")
        iSql.Add("CREATE TABLE tblLV_CTChannels(lCTChannelsID AUTOINCREMENT,lCalcTextID INTEGER,sChannel VARCHAR(10),bDeleted YESNO,PRIMARY KEY(lCTChannelsID));")
        iSql.Add("CREATE TABLE tblLV_Pipe(lObjectID INTEGER,lAnchor INTEGER,bHorizontal YESNO,bDeleted YESNO,PRIMARY KEY(lObjectID));")
        iSql.Add("CREATE TABLE tblStaticText(lObjectID INTEGER,sText VARCHAR(255),sTextColor VARCHAR(10),lTextSize INTEGER,bDeleted YESNO,PRIMARY KEY(lObjectID));")
        ' The lookup ids are given explicitly, from 0 to 11, and are not generated by the
        ' database.
        iSql.Add("CREATE TABLE tlkpLiveViewObject(lObjectTypeID INTEGER,sDescription VARCHAR(25),PRIMARY KEY(lObjectTypeID));")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(0,'Void');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(1,'ActiveRelay');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(2,'ActiveSensor');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(3,'Active4to20Out');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(4,'ActiveUser');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(5,'ActiveText');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(6,'ActiveCalc');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(7,'ActiveHist');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(8,'Controller');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(9,'Symbol');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(10,'StaticText');")
        iSql.Add("INSERT INTO tlkpLiveViewObject(lObjectTypeID, sDescription) VALUES(11,'Pipe');")

        Try
            db.NewConnection()
            ' Runs the list from index 0 upward. The first statement that throws ends the loop,
            ' which leaves the earlier statements applied and version 5 unwritten.
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(5)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version 5", MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version6() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iSql As New ArrayList

        iSql.Add("CREATE TABLE tblFormula(lFormulaID AUTOINCREMENT,sFormulaName VARCHAR(255),sFormulaExpression VARCHAR(255),sFormulaQuery MEMO,sFormulaNotes VARCHAR(255),lSystemID INTEGER,PRIMARY KEY(lFormulaID));")
        iSql.Add("CREATE TABLE tblFormulaTestLink(lFormulaTestLinkID AUTOINCREMENT,lFormulaID INTEGER,lTestID INTEGER,PRIMARY KEY(lFormulaTestLinkID));")
        ' The new column is added to existing controllers, and the next statement fills it.
        iSql.Add("ALTER TABLE tblController ADD lLiveViewID INTEGER;")
        ' Controllers that existed before this step get 0 in lLiveViewID instead of null.
        iSql.Add("UPDATE tblController SET lLiveViewID = 0 WHERE lLiveViewID IS null;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(6)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version 6", MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version7() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        ' The version number is held once in iVersion and used for both the version row and the
        ' error text, so the two always match.
        Dim iVersion As Integer = 7
        Dim iSql As New ArrayList


        ' Adds the same column that Version10 tests for before trying to add it again.
        iSql.Add("ALTER TABLE tblFormula ADD COLUMN sUOM VARCHAR(25);")
        iSql.Add("CREATE TABLE tblReportFormula(lReportFormulaID AUTOINCREMENT,lReportID INTEGER,lFormulaID INTEGER,bIncludeAlarms YESNO,bIncludeLimits  YESNO,dtStartDate DATETIME,dtEndDate DATETIME,PRIMARY KEY(lReportFormulaID));")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version8() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 8
        Dim iSql As New ArrayList

        ' Changes the column's type to MEMO, so formula expressions are no longer limited to the
        ' 255 characters set in Version6.
        iSql.Add("ALTER TABLE tblFormula ALTER COLUMN sFormulaExpression MEMO;")


        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version9() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 9
        Dim iSql As New ArrayList

        ' Adds both columns in one statement, so the step either gets past this line with both
        ' columns or fails here.
        iSql.Add("ALTER TABLE tblController ADD sDefaultCustomView VARCHAR(255),bBoardView YESNO;")


        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version10() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 10
        Dim iSql As New ArrayList

        ' Version 7 already adds sUOM, so the column is only added when it is missing.
        If Not FormulaHasUOM() Then
            iSql.Add("ALTER TABLE tblFormula ADD COLUMN sUOM VARCHAR(25);")
        End If


        ' FormulaHasUOM runs before this Try, so an exception from it is caught in RunUpdates, not
        ' here. When the column already exists the list is empty, the loop 0 To -1 runs no times,
        ' and version 10 is still recorded.
        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    ''' <summary>
    ''' Tests whether tblFormula has an sUOM column by querying it and looking at what comes back.
    ''' </summary>
    Private Function FormulaHasUOM() As Boolean
        Dim iTable As DataSet

        ' A missing column makes the probe fail, which is the answer here, not an error to show.
        db.Silent = True
        db.NewConnection()
        ' WHERE 1 = 0 returns no rows, so the query only checks that the column can be named, and
        ' it costs nothing however large the table is.
        iTable = db.QueryWithDataset("SELECT sUOM FROM tblFormula WHERE 1 = 0", "tUOM")
        db.CloseConnection()
        ' Silent is set back at once, so later steps report their errors normally.
        db.Silent = False
        ' Any returned DataSet, even one with no rows, means the query ran and the column exists.
        ' Nothing is taken to mean the column is absent.
        Return iTable IsNot Nothing
    End Function

    Public Function Version11() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 11
        Dim iSql As New ArrayList

        ' Four single-column indexes on tblTestData are dropped before one combined index is
        ' built. If any DROP throws, the CREATE below never runs and version 11 is not recorded.
        iSql.Add("DROP INDEX tblTestDatalTestAlarmID ON tblTestData;")
        iSql.Add("DROP INDEX lUserID ON tblTestData;")
        iSql.Add("DROP INDEX tblTestDatalTestID ON tblTestData;")
        iSql.Add("DROP INDEX tblTestDatalTestLimitID ON tblTestData;")
        ' The combined index orders by test first and then by time added, which matches lookups
        ' that search both columns together.
        iSql.Add("CREATE INDEX DuplicateSearch ON tblTestData (lTestID ASC,dtAdded ASC);")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version12() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 12
        Dim iSql As New ArrayList

        ' MEMO holds text longer than the 255-character VARCHAR columns used elsewhere here.
        iSql.Add("ALTER TABLE tblController ADD COLUMN sLastLiveViewPath MEMO;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version13() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 13
        Dim iSql As New ArrayList

        ' Adds a run-time column to the scheduled poll table.
        iSql.Add("ALTER TABLE tblAutoPoll ADD COLUMN dtLastRuntime Date;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version14() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 14
        Dim iSql As New ArrayList

        ' Five columns go into tblAutoPollResult in a single ALTER statement.
        iSql.Add("ALTER TABLE tblAutoPollResult ADD COLUMN sNotes VARCHAR(255), bConnectSuccess YESNO, bLogonSuccess YESNO, bDownloadDataSuccess YESNO, bDownloadAlarmsSuccess YESNO;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version15() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 15
        Dim iSql As New ArrayList

        ' Adds the port column that Version33 later sets to 25 on the matched mail configuration
        ' row.
        iSql.Add("ALTER TABLE tblEMailConfig ADD COLUMN lSmtpServerPort INT;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version16() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 16
        Dim iSql As New ArrayList

        ' Adds the display-name column that Version33 also fills.
        iSql.Add("ALTER TABLE tblEMailConfig ADD COLUMN sName Varchar(80);")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version17() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 17
        Dim iSql As New ArrayList

        ' Both the address and the controller are NOT NULL, so every notify row must name a
        ' controller. Version23 later adds a poll id to this table.
        iSql.Add("CREATE TABLE tblAutoPollNotify(lAutoPollNotifyID AUTOINCREMENT,sEmailAddress VARCHAR(100) NOT NULL,lControllerID INT NOT NULL,PRIMARY KEY(lAutoPollNotifyID));")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version18() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 18
        Dim iSql As New ArrayList

        ' This column has the same name as the one Version5 adds, but it goes on tblAutoPoll, not
        ' the alarm list.
        iSql.Add("ALTER TABLE tblAutoPoll ADD bEmailOut YESNO;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version19() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 19
        Dim iSql As New ArrayList

        ' These are plain inserts with no key given. The rows are added only once because the
        ' version row written below stops RunUpdates from calling this step again.
        iSql.Add("INSERT INTO tlkpAutoPollHistoryRange (sDataHistoryRange) VALUES('Last 7 Days')")
        iSql.Add("INSERT INTO tlkpAutoPollHistoryRange (sDataHistoryRange) VALUES('Last 14 Days')")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version20() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 20
        Dim iSql As New ArrayList

        ' Adds another flag column to tblAutoPoll.
        iSql.Add("ALTER TABLE tblAutoPoll ADD bPollForNewAlarms YESNO;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version21() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 21
        Dim iSql As New ArrayList

        ' Both non-key columns are NOT NULL, so every minutely schedule row must name its poll and
        ' its interval.
        iSql.Add("CREATE TABLE tblAutoPoll_Minutely(lAutoPollMinutelyID AUTOINCREMENT,lAutoPollID INTEGER NOT NULL,lEveryXMinutes INTEGER NOT NULL,PRIMARY KEY (lAutoPollMinutelyID));")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version22() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 22
        Dim iSql As New ArrayList

        ' Adds one recurrence type by name only; its key, if any, comes from the table.
        iSql.Add("INSERT INTO tlkpAutoPollRecurType (sRecurType) VALUES('Minutely')")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version23() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 23
        Dim iSql As New ArrayList

        ' The new column is nullable, so notify rows added before this step have no poll id.
        iSql.Add("ALTER TABLE tblAutoPollNotify ADD COLUMN lAutoPollID INTEGER;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version24() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 24
        Dim iSql As New ArrayList

        ' The two alarm values are stored as SINGLE, the same floating type used for the report
        ' axis limits in Version4.
        iSql.Add("ALTER TABLE tblTest ADD COLUMN lHighAlarm SINGLE, lLowAlarm SINGLE;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version25() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 25
        Dim iSql As New ArrayList

        ' Adds a password column limited to 20 characters.
        iSql.Add("ALTER TABLE tblAutoPoll ADD COLUMN sPassword Varchar(20);")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version26() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 26
        Dim iSql As New ArrayList

        ' The setpoint pair uses the same SINGLE type as the alarm pair added in Version24.
        iSql.Add("ALTER TABLE tblTest ADD COLUMN lUpperSetpoint SINGLE, lLowerSetpoint SINGLE;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version27() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 27
        Dim iSql As New ArrayList

        ' Adds a single SINGLE column to tblTestLimit.
        iSql.Add("ALTER TABLE tblTestLimit ADD COLUMN lControlTestID SINGLE;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version28() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 28
        Dim iSql As New ArrayList

        ' Adds one controller type row; no key is given here.
        iSql.Add("INSERT INTO tlkpControllerType(sControllerType, sManufacturer) VALUES('Aegis', 'Torlelio');")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version29() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 29
        Dim iSql As New ArrayList

        ' Continues the ids 1 to 4 written by Version3 with id 5.
        iSql.Add("INSERT INTO tlkpChannelType(lTypeID, sTypeID, sTypeDescription) VALUES(5, 'F', 'Frequency Control');")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version30() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 30
        Dim iSql As New ArrayList

        ' Adds a flag column to every controller row.
        iSql.Add("ALTER TABLE tblController ADD COLUMN bMetricUnits YESNO;")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version31() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 31
        Dim iSql As New ArrayList

        ' Adds one connect method row by name only.
        iSql.Add("INSERT INTO tlkpConnectMethod(sConnectMethod) VALUES('PPP');")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    Public Function Version32() As Boolean
        Dim iResult As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 32
        Dim iSql As New ArrayList

        ' Matches the minutely table from Version21, except that both non-key columns here allow
        ' null.
        iSql.Add("CREATE TABLE tblAutoPoll_Hourly(lAutoPollHourlyID AUTOINCREMENT,lAutoPollID INTEGER,lEveryXHours INTEGER,PRIMARY KEY(lAutoPollHourlyID));")

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
            UpdateVersionTable(iVersion)
        Catch ex As Exception
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try
    End Function

    ''' <summary>
    ''' From this step on, a flag decides after the Try whether to write the version row. The flag
    ''' is cleared in the Catch, so the version number is recorded only when the SQL ran without an
    ''' exception.
    ''' </summary>
    Public Function Version33() As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 33
        Dim iSql As String
        Dim iRunUpdateTableVersion As Boolean

        ' Rewrites the mail server settings on the configuration row whose server address equals
        ' either of two earlier values. That row's id comes from the subquery. If no row matches,
        ' nothing changes and the step still counts as done.
        iSql = "UPDATE tblEmailConfig SET sSMTPServerAddress = 'relay.mailrelay.example', sEMailAddress = 'autopoll@mailrelay.example', sUserName = 'autopoll@mailrelay.example', sPassword = '<smtp-password>', sName = 'Seldatix AutoPoll', lSmtpServerPort = 25 WHERE (((lEmailConfigID)=(SELECT lEmailConfigID FROM tblEmailConfig WHERE sSMTPServerAddress = 'mail.torlelio.example' OR sSMTPServerAddress = 'relay.legacyhost.example')));"
        iRunUpdateTableVersion = True

        Try
            db.NewConnection()
            db.ExecuteNonQuery(iSql)
            db.CloseConnection()
        Catch ex As Exception
            iRunUpdateTableVersion = False
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try

        ' This runs after the connection is closed; UpdateVersionTable opens its own connection.
        If iRunUpdateTableVersion = True Then
            UpdateVersionTable(iVersion)
        End If
    End Function

    Public Function Version34() As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 34
        Dim iSql As New ArrayList
        Dim iRunUpdateTableVersion As Boolean

        ' Adds the controller type that Version36 later renames.
        iSql.Add("INSERT INTO tlkpControllerType (sControllerType, sManufacturer) VALUES('DCM500', 'Contoso Dosing Systems');")
        ' Two controllers that had different addresses are moved onto one shared address and told
        ' apart by ports 1001 and 1003. Rows are matched by their old address, so a database with
        ' no such rows is left unchanged.
        iSql.Add("UPDATE tblController SET sIPAddress = '203.0.113.86', sIPPort = '1001' WHERE sIPAddress = '203.0.113.206';")
        iSql.Add("UPDATE tblController SET sIPAddress = '203.0.113.86', sIPPort = '1003' WHERE sIPAddress = '203.0.113.207';")

        iRunUpdateTableVersion = True

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
        Catch ex As Exception
            iRunUpdateTableVersion = False
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try

        If iRunUpdateTableVersion = True Then
            UpdateVersionTable(iVersion)
        End If
    End Function

    Public Function Version35() As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 35
        Dim iSql As New ArrayList
        Dim iRunUpdateTableVersion As Boolean

        ' The column is widened first because the update below stores a host name that can be
        ' longer than the old limit. Reversing the two statements could make that update fail.
        iSql.Add("ALTER TABLE tblController ALTER COLUMN sIPAddress TEXT(100);")
        ' Every controller whose address matches the pattern or either exact value is pointed at
        ' one host name, including the rows that Version34 moved.
        iSql.Add("UPDATE tblController SET sIPAddress = 'controller.torlelio.example' WHERE sIPAddress LIKE '203.0.113.%' OR sIPAddress = '203.0.113.86' OR sIPAddress = '203.0.113.132';")

        iRunUpdateTableVersion = True

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
        Catch ex As Exception
            iRunUpdateTableVersion = False
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try

        If iRunUpdateTableVersion = True Then
            UpdateVersionTable(iVersion)
        End If
    End Function

    Public Function Version36() As Boolean
        Dim i As Integer
        Dim iVersion As Integer = 36
        Dim iSql As New ArrayList
        Dim iRunUpdateTableVersion As Boolean

        iSql.Add("INSERT INTO tlkpControllerType (sControllerType,sManufacturer) VALUES('ProMix','Contoso Dosing Systems');")
        ' The rename runs after the insert and matches only the name written by Version34, so the
        ' ProMix row just added is not affected.
        iSql.Add("UPDATE tlkpControllerType SET sControllerType = 'DCM' WHERE sControllerType = 'DCM500';")

        iRunUpdateTableVersion = True

        Try
            db.NewConnection()
            For i = 0 To (iSql.Count - 1)
                db.ExecuteNonQuery(iSql.Item(i))
            Next
            db.CloseConnection()
        Catch ex As Exception
            iRunUpdateTableVersion = False
            MsgBox("An error occurred trying to update the database to Version " & iVersion, MsgBoxStyle.Critical, "Database Update Error!")
        End Try

        If iRunUpdateTableVersion = True Then
            UpdateVersionTable(iVersion)
        End If
    End Function

    ''' <summary>
    ''' Appends one history row for the given version and leaves earlier rows in place; RunUpdates
    ''' relies on this when it reads MAX.
    ''' </summary>
    Public Function UpdateVersionTable(ByVal NewVersionNumber As Integer) As Boolean
        Dim iSql As String

        iSql = "INSERT INTO tblDatabaseVersion"
        ' Now is turned into text in month/day/year form, whatever the current culture. The #
        ' delimiters make the database read that text as a date literal.
        iSql = iSql & "(lDBVersionNumber,dtAdded) VALUES(" & NewVersionNumber & ",#" & Now.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)"

        Try
            db.NewConnection()
            db.ExecuteNonQuery(iSql)
            db.CloseConnection()
        Catch ex As Exception
            ' Shows the full exception text instead of the fixed message the steps use. The
            ' failure is not passed back, so the calling step goes on as if its number had been
            ' stored, and the step runs again on the next start because MAX has not risen.
            MsgBox(ex.ToString)
        End Try
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The schema updates run during Load, before the user can do anything in the window.
        RunUpdates()
        ' The form is disposed as soon as RunUpdates returns, whether or not any step failed.
        Dispose()
    End Sub
End Class
