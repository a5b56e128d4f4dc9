' Builds an arithmetic formula over stored test readings and turns it into a SQL query that
' computes the formula for each time stamp. Tests are added by ID, and each one is looked up in
' the database to get its channel, controller, system path and an alias, such as R3_con1, that the
' formula text must use. CheckFormulaSyntax runs simple text checks and then calls
' ShowFormulaSample, which runs ParseFormulaIntoSqlQuery to set FormulaQuery and opens a sample
' form with it. The query joins one copy of tblTestData per test on dtAdded. Tests must therefore
' be added before parsing, and the first test added is the base of every join.
Imports dbWrapper

Public Class FormulaSetup

    Private _FormulaName As String = String.Empty
    Private _FormulaExpression As String = String.Empty
    Private _FormulaQuery As String = String.Empty
    Private _UnitsOfMeasure As String = String.Empty
    Private _ParentSystemID As Integer
    ''' <summary>
    ''' Holds boxed TestInfo values in the order they were added. Index 0 becomes the base table and
    ''' the date column of the generated query, and no test ID appears twice because AddTest checks
    ''' first.
    ''' </summary>
    Private _TestInfoList As New ArrayList()
    ''' <summary>
    ''' Describes one test the formula may use. TestAlias is the name the formula text must contain,
    ''' and the query reads that test's values as TestAlias.lTestData.
    ''' </summary>
    Public Structure TestInfo
        Public TestID As Integer
        Public TestName As String
        Public SystemPath As String
        Public SystemID As Integer
        Public ParentNameOfTest As String
        Public ParentNameAlias As String
        Public ControllerID As Integer
        Public ManualTestGroupID As Integer
        Public Channel As String
        Public TestAlias As String
        Public MinMaxAvg As String
        Public FullPath As String
    End Structure
    ''' <summary>
    ''' The constructor fills this once with letters, digits, the operators, period, space and
    ''' underscore. The property returns this same list object, so callers share and can change it.
    ''' </summary>
    Private arlAllowedFormulaChars As New ArrayList()
    Public ReadOnly Property AllowedFormulaChars() As ArrayList
        Get
            Return arlAllowedFormulaChars
        End Get
    End Property
    Public Property FormulaQuery() As String
        Get
            Return _FormulaQuery
        End Get
        Set(ByVal value As String)
            _FormulaQuery = value
        End Set
    End Property
    Public Property FormulaExpression() As String
        Get
            Return _FormulaExpression
        End Get
        Set(ByVal value As String)
            _FormulaExpression = value
        End Set
    End Property
    Public Property UOM() As String
        Get
            Return _UnitsOfMeasure
        End Get
        Set(ByVal value As String)
            _UnitsOfMeasure = value
        End Set
    End Property
    Private ReadOnly Property TestInfoList() As ArrayList
        Get
            Return _TestInfoList
        End Get
    End Property

    ''' <summary>
    ''' Each new ID costs database queries in GetControllerTestInfo. IDs already stored are skipped,
    ''' and so is a repeat later in the same list, so the list keeps one entry per test.
    ''' </summary>
    Public Sub AddTest(ByVal TestIDList As ArrayList)
        Dim i As Integer
        Dim tInfo As TestInfo

        For i = 0 To TestIDList.Count - 1
            'If test ID already in list, do nothing
            If TestIDExists(TestIDList.Item(i)) = False Then
                tInfo = GetControllerTestInfo(TestIDList.Item(i))
                TestInfoList.Add(tInfo)
            End If
        Next

    End Sub

    Public Sub AddTest(ByVal TestID As Integer)
        Dim alTests As New ArrayList
        alTests.Add(TestID)
        AddTest(alTests)
    End Sub

    ''' <summary>
    ''' Walks the stored tests from the end so that RemoveAt does not shift entries not yet visited.
    ''' A matched ID is also removed from the passed list, so the caller's ArrayList is changed and
    ''' each ID removes at most one entry.
    ''' </summary>
    Public Sub RemoveTest(ByVal TestIDList As ArrayList)
        Dim i, j As Integer

        For i = TestInfoList.Count - 1 To 0 Step -1
            For j = 0 To TestIDList.Count - 1
                If GetTest(i).TestID = TestIDList.Item(j) Then
                    TestInfoList.RemoveAt(i)
                    TestIDList.RemoveAt(j)
                    Exit For
                End If
            Next
        Next
    End Sub

    Public Sub RemoveTest(ByVal TestID As Integer)
        Dim alTests As New ArrayList
        alTests.Add(TestID)
        RemoveTest(alTests)
    End Sub

    Public Function GetFormulaExpression() As String
        Return FormulaExpression
    End Function

    ''' <summary>
    ''' Returns a copy of the stored structure, so changing its fields does not change the list. An
    ''' index outside the list throws from ArrayList.Item.
    ''' </summary>
    Public Function GetTest(ByVal index As Integer) As TestInfo
        Dim obj As Object
        obj = TestInfoList.Item(index)
        If Not obj Is Nothing Then
            Return CType(obj, TestInfo)
        End If
    End Function

    Public Function TestCount() As Integer
        Return TestInfoList.Count
    End Function

    Public Sub SetUnitOfMeasure(ByVal UOM As String)
        Me.UOM = UOM
    End Sub

    Public Function GetUnitOfMeasure() As String
        Return UOM
    End Function

    ''' <summary>
    ''' Scans the whole list without stopping early and gives True if any stored test has the ID.
    ''' </summary>
    Public Function TestIDExists(ByVal TestID As Integer) As Boolean
        Dim i As Integer
        TestIDExists = False
        For i = 0 To TestInfoList.Count - 1
            If GetTest(i).TestID = TestID Then
                TestIDExists = True
            End If
        Next
    End Function

    ''' <summary>
    ''' Writes FormulaQuery from the expression and the stored tests. resultFieldIndex has one slot
    ''' per character of the expression: operators and aliases go in at their start positions, other
    ''' characters fill the gaps, and the non-empty slots joined in order give the Result column. At
    ''' least one test is needed, since GetTest(0) supplies the date column and the join base; with
    ''' no tests, or with an empty expression, an index read throws.
    ''' </summary>
    Private Sub ParseFormulaIntoSqlQuery(ByVal FormulaExpression As String)
        Dim i, j, k, fs, testdex, tTest As Integer
        Dim alDivisorList As List(Of String) = Formulas.ParseExpression.GetDivisors(FormulaExpression)
        Dim sqlSelectClause, sqlFromClause, sqlWhereClause, sqlOrderClause As String
        Dim dividendIndex As Integer
        ' These characters are copied into the SELECT text as they are; every other character is
        ' either part of an alias or filled in one at a time below.
        Dim OpList() As String = {"(", ")", "^", "*", "/", "+", "-"}
        Dim op, tParameter, resultField As String
        Dim resultFieldIndex As New ArrayList
        Dim aliasList As ArrayList
        Dim tworeq As Boolean
        'prep base array
        For fs = 0 To FormulaExpression.Length - 1
            resultFieldIndex.Add(String.Empty)
        Next
        'fill base array with operators
        For fs = 0 To FormulaExpression.Length - 1
            For Each op In OpList
                If FormulaExpression.Chars(fs) = op Then
                    resultFieldIndex.Item(fs) = FormulaExpression.Chars(fs)
                    Exit For
                End If
            Next
        Next
        aliasList = New ArrayList
        For testdex = 0 To TestInfoList.Count - 1
            aliasList.Add(GetTest(testdex).TestAlias)
        Next
        ' Each whole alias found in the expression is stored at its start position, so repeated
        ' uses are all found, and R3_con1 is not found inside R3_con12.
        For fs = 0 To aliasList.Count - 1
            For Each found As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(FormulaExpression, WholeAliasPattern(aliasList.Item(fs)))
                resultFieldIndex.Item(found.Index) = aliasList.Item(fs)
            Next
        Next
        ' Walks the slots by jumping over each stored piece. For R3_con1/2 with alias R3_con1,
        ' slot 0 holds the 7-character alias, so fs jumps to 7; the slash moves it to 8; the empty
        ' slot 8 is filled with 2 and then passed. Slots 1 to 6 stay empty and add nothing to the
        ' query.
        fs = 0
        'create result column
        Do
            tParameter = resultFieldIndex.Item(fs)
            If tParameter.Length = 0 Then
                resultFieldIndex.Item(fs) = FormulaExpression.Chars(fs).ToString
            End If
            ' When the slot was empty, tParameter still has length 0, so fs stays put; the next
            ' pass reads the character just stored and moves one step.
            fs = fs + tParameter.Length
        Loop While fs < resultFieldIndex.Count
        Dim filterList As New List(Of String)
        resultField = String.Empty
        ' Turns each alias slot into that test's value column, so R3_con1 becomes
        ' R3_con1.lTestData. Slots are compared whole, so a single-character slot never matches a
        ' longer alias.
        For testdex = 0 To TestInfoList.Count - 1
            For i = 0 To resultFieldIndex.Count - 1
                If GetTest(testdex).TestAlias = resultFieldIndex.Item(i) Then
                    resultFieldIndex.Item(i) = resultFieldIndex.Item(i) & ".lTestData"
                End If
            Next
        Next
        'replace divisors with Alias and filter first
        If Not alDivisorList Is Nothing Then
            For Each strValue As String In alDivisorList
                For testdex = 0 To TestInfoList.Count - 1
                    ' Aliases in each divisor get the same column suffix, using whole-alias
                    ' matching. The doubled dollar signs stop Regex.Replace from reading a $ in
                    ' the alias as a group reference.
                    strValue = System.Text.RegularExpressions.Regex.Replace(strValue, WholeAliasPattern(GetTest(testdex).TestAlias), (GetTest(testdex).TestAlias & ".lTestData").Replace("$", "$$"))
                Next
                ' Only divisors that contain a test column are kept, and each only once. Each one
                ' becomes a "<> 0" condition in the WHERE clause, so rows where it is zero are not
                ' returned.
                If strValue.Contains(".lTestData") AndAlso filterList.Contains(strValue) = False Then
                    filterList.Add(strValue)
                End If
            Next
        End If
        'convert resultFieldIndex array into select clause string
        sqlSelectClause = "SELECT " & GetTest(0).TestAlias & ".dtAdded AS DateAdded"
        ' The comma is added once, before the first slot. With the example above the clause reads
        ' SELECT R3_con1.dtAdded AS DateAdded,R3_con1.lTestData/2 AS Result.
        For i = 0 To resultFieldIndex.Count - 1
            If i = 0 Then
                sqlSelectClause = sqlSelectClause & ","
            End If
            If Not resultFieldIndex.Item(i) = String.Empty Then
                sqlSelectClause = sqlSelectClause + resultFieldIndex.Item(i)
            End If
        Next
        sqlSelectClause = sqlSelectClause & " AS Result"
        'create join statements (from clause) for each test in the array list GetTestInfo
        sqlFromClause = "FROM "
        ' With three tests A, B and C this gives FROM ((tblTestData AS A INNER JOIN tblTestData AS
        ' B ON A.dtAdded=B.dtAdded) INNER JOIN tblTestData AS C ON A.dtAdded=C.dtAdded). One
        ' opening parenthesis per join is written first, and each join closes one. Every join
        ' matches the first test's dtAdded, so only times present for every test give a row.
        For j = 0 To TestInfoList.Count - 1
            If j > 0 Then
                sqlFromClause = sqlFromClause + " INNER JOIN tblTestData AS " + GetTest(j).TestAlias
                sqlFromClause = sqlFromClause & " ON " & GetTest(0).TestAlias & ".dtAdded="
                sqlFromClause = sqlFromClause & GetTest(j).TestAlias & ".dtAdded)"
            Else
                'prep table structure
                If TestInfoList.Count > 1 Then
                    For k = 0 To TestInfoList.Count - 2
                        sqlFromClause = sqlFromClause & "("
                    Next k
                End If
                sqlFromClause = sqlFromClause + "tblTestData AS " + GetTest(j).TestAlias
            End If
        Next j
        'where clause
        sqlWhereClause = "WHERE "
        ' Each copy of tblTestData is limited to its own test's ID, and the zero-divisor filters
        ' follow.
        For j = 0 To TestInfoList.Count - 1
            If j > 0 Then
                sqlWhereClause = sqlWhereClause & " AND "
            End If
            sqlWhereClause = sqlWhereClause + GetTest(j).TestAlias & ".lTestID=" & GetTest(j).TestID
        Next j
        If Not filterList Is Nothing Then
            For Each strName In filterList
                sqlWhereClause = sqlWhereClause + " AND " & strName & " <> 0"
            Next
        End If

        'order clause
        sqlOrderClause = String.Empty
        ' Rows come back in the time order of the first test. GetTest(0) was already read above,
        ' so the list is not empty here.
        If TestInfoList.Count > 0 Then
            sqlOrderClause = "ORDER BY " & GetTest(0).TestAlias & ".dtAdded"
        End If

        ' The query is only stored here; ShowFormulaSample reads FormulaQuery afterwards.
        FormulaQuery = sqlSelectClause & " " & sqlFromClause & " " & sqlWhereClause & " " & sqlOrderClause
    End Sub

    ''' <summary>Matches the alias where no letter, digit or underscore touches it on either side.</summary>
    Private Shared Function WholeAliasPattern(ByVal TestAlias As String) As String
        ' Regex.Escape makes any special characters in the alias match literally.
        Return "(?<![A-Za-z0-9_])" & System.Text.RegularExpressions.Regex.Escape(TestAlias) & "(?![A-Za-z0-9_])"
    End Function

    ''' <summary>
    ''' Reads the text before " AS Result"; the Substring length of k - 1 also drops the space in
    ''' front of it. If that text is absent, IndexOf gives -1 and Substring throws. For each slash,
    ''' the rest of the text after it is added once for every operator character that follows, so
    ''' the list can hold the same entry several times.
    ''' </summary>
    Private Function GetDivisors(ByVal SqlExpression As String) As ArrayList
        Dim divExprList As New ArrayList
        Dim i, j, k As Integer
        Dim tstr As String

        k = SqlExpression.IndexOf("AS Result", 0)
        tstr = SqlExpression.Substring(0, k - 1)
        tstr.Replace(" ", "")

        For i = 0 To tstr.Length - 1
            If tstr.Chars(i) = "/" Then
                For j = i + 1 To tstr.Length - 1
                    If tstr.Chars(j) = "^" OrElse tstr.Chars(j) = "/" OrElse tstr.Chars(j) = "*" OrElse tstr.Chars(j) = "-" OrElse tstr.Chars(j) = "+" Then
                        divExprList.Add(tstr.Substring(i + 1, tstr.Length - i - 1))
                    End If
                Next j
            End If
        Next i
        Return divExprList
    End Function

    ''' <summary>
    ''' Parses the stored FormulaExpression property, then opens frmFormulaSample without waiting if
    ''' the form reports data. Returns False only when the form is shown. An empty sample or any
    ''' exception, including one thrown during parsing, returns True.
    ''' </summary>
    Public Function ShowFormulaSample() As Boolean
        Try
            ParseFormulaIntoSqlQuery(FormulaExpression)
            If FormulaExpression.Length > 0 Then
                Dim frmSample As New frmFormulaSample(FormulaQuery, FormulaExpression)
                If frmSample.IsEmpty = False Then
                    frmSample.Show()
                    ShowFormulaSample = False
                Else
                    ShowFormulaSample = True
                End If
            Else
                ShowFormulaSample = True
                MsgBox("Invalid Formula Expression", MsgBoxStyle.Exclamation, "Formula Setup")
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function


    ''' <summary>
    ''' Returns True after showing a message box when a check fails; otherwise it returns
    ''' ShowFormulaSample's result, so False means the sample form opened. The checks read the
    ''' FormulaExpression parameter, while the sample is built from the stored FormulaExpression
    ''' property, so that property must hold the text being checked.
    ''' </summary>
    Public Function CheckFormulaSyntax(ByVal FormulaExpression As String) As Boolean
        Dim i, j, lp, rp As Integer
        Dim lastdigit As Boolean = True
        Dim limitlength As Integer

        CheckFormulaSyntax = True
        If Trim(FormulaExpression).Length = 0 Then
            MsgBox("Invalid Formula Expression", MsgBoxStyle.Exclamation, "Formula Setup")
            Exit Function
        End If

        'check parenthesis
        For i = 0 To FormulaExpression.Length - 1
            If FormulaExpression.Chars(i) = "(" Then
                lp = lp + 1
            End If
            If FormulaExpression.Chars(i) = ")" Then
                rp = rp + 1
            End If
        Next
        ' Only the counts are compared, so ")a(" passes this check.
        If lp <> rp Then
            MsgBox("Parenthesis are mis-matched", MsgBoxStyle.Exclamation, "Formula Setup")
            Exit Function
        End If
        'check for two operators
        For i = 0 To FormulaExpression.Length - 1
            ' After each operator, spaces are skipped and the next character is tested. Another
            ' operator fails the check, so "a * -2" is refused, while a parenthesis ends the scan,
            ' so "a*(-2)" passes.
            If FormulaExpression.Chars(i) = "^" OrElse _
               FormulaExpression.Chars(i) = "*" OrElse FormulaExpression.Chars(i) = "-" OrElse FormulaExpression.Chars(i) = "+" _
            OrElse FormulaExpression.Chars(i) = "/" Then
                For j = i + 1 To FormulaExpression.Length - 1
                    If FormulaExpression.Chars(j) = "^" OrElse _
                       FormulaExpression.Chars(j) = "*" OrElse FormulaExpression.Chars(j) = "-" OrElse FormulaExpression.Chars(j) = "+" _
                    OrElse FormulaExpression.Chars(j) = "/" Then
                        MsgBox("Operators must be separated with a Parameter Alias or literal value", MsgBoxStyle.Exclamation, "Formula Setup")
                        Exit Function
                    ElseIf FormulaExpression.Chars(j) = " " Then

                    Else
                        Exit For
                    End If
                Next j
            End If
        Next i
        'make sure period is directly to the left or Right of a integer or not present
        lastdigit = True
        ' A period passes if a numeric character sits right next to it on either side, so ".5" and
        ' "5." pass and "a.b" fails.
        For i = 0 To FormulaExpression.Length - 1
            If FormulaExpression.Chars(i) = "." Then
                lastdigit = False
                limitlength = i - 1
                If limitlength >= 0 Then
                    If IsNumeric(FormulaExpression.Chars(limitlength)) Then
                        lastdigit = True
                    End If
                End If
                limitlength = i + 1
                If limitlength < FormulaExpression.Length Then
                    If IsNumeric(FormulaExpression.Chars(limitlength)) Then
                        lastdigit = True
                    End If
                End If
                If lastdigit = False Then
                    MsgBox("Decimals must be directly to the left or right of an integer", MsgBoxStyle.Exclamation, "Formula Setup")
                    Exit Function
                End If
            End If
        Next i

        'check divisors - cannot be 0
        For i = 0 To FormulaExpression.Length - 1
            ' Only the first non-space character after a slash is tested, so any divisor literal
            ' starting with 0, such as 0.5, is refused. A divisor column that holds zero is
            ' handled by the query filters instead.
            If FormulaExpression.Chars(i) = "/" Then
                For j = i + 1 To FormulaExpression.Length - 1
                    If FormulaExpression.Chars(j) = "0" Then
                        MsgBox("Division by zero is not allowed", MsgBoxStyle.Exclamation, "Formula Setup")
                        Exit Function
                    ElseIf FormulaExpression.Chars(j) = " " Then

                    Else
                        Exit For
                    End If
                Next j
            End If
        Next i
        CheckFormulaSyntax = ShowFormulaSample()
    End Function

    ''' <summary>
    ''' Builds a TestInfo from one row for the test and its controller plus the chain of parent
    ''' systems. It then derives the alias used in formulas. The connection opened here is closed in
    ''' Finally even if a query throws.
    ''' </summary>
    Private Function GetControllerTestInfo(ByVal TestID As Integer) As TestInfo
        Dim Index As Integer
        Dim strSystemID As String
        Dim strPathSQL, strSql As String
        Dim ControllerID, ParentSystemID As Integer
        Dim DAO As dbWrapper.DataAccessOleDbStyle
        Dim dsPath, dsData As DataSet
        Dim drPath, drData As DataRow
        Dim strTestName, strSystemPath As String

        Dim tInfo As New TestInfo

        strSql = "SELECT T.lTestID,T.sTestName,T.sChannel,"
        strSql += "C.sControllerName,C.lControllerID,C.lSystemID"
        strSql += " FROM tblController C LEFT OUTER JOIN tblTest T ON C.lControllerID = T.lControllerID"
        strSql = strSql & " WHERE T.lTestID = " & TestID

        DAO = New DataAccessOleDbStyle
        DAO.NewConnection()
        Try
            dsData = DAO.QueryWithDataset(strSql, "tTestInfo")
            ' The query expects one row. If there are several, the last row's values are kept; if
            ' there are none, the fields keep their defaults.
            For Each drData In dsData.Tables(0).Rows
                strTestName = drData("sTestName")
                tInfo.Channel = drData("sChannel")
                tInfo.ControllerID = drData("lControllerID")

                ' InStrRev gives the 1-based start of the last match, ignoring case, and a
                ' 7-letter word that ends the name starts at Length - 6. For "Temp Maximum" (12
                ' characters) it starts at 6, so the test is marked max.
                If strTestName.Length > 6 AndAlso InStrRev(strTestName, "Maximum", , CompareMethod.Text) = strTestName.Length - 6 Then
                    tInfo.MinMaxAvg = "max"
                ElseIf strTestName.Length > 6 AndAlso InStrRev(strTestName, "Minimum", , CompareMethod.Text) = strTestName.Length - 6 Then
                    tInfo.MinMaxAvg = "min"
                Else
                    tInfo.MinMaxAvg = ""
                End If
                tInfo.ParentNameOfTest = drData("sControllerName")
                tInfo.TestID = drData("lTestID")
                tInfo.TestName = drData("sTestName")
                tInfo.SystemID = drData("lSystemID")
            Next

            ControllerID = tInfo.ControllerID
            ParentSystemID = IIf(IsDBNull(tInfo.SystemID), 0, tInfo.SystemID)
            strSystemPath = String.Empty
            ' Each pass prepends one system name and moves to that system's parent until the
            ' parent is 0 or null. For a test in system Line whose parent is Plant, the path
            ' becomes \Plant\Line.
            While ParentSystemID > 0
                strPathSQL = "SELECT lSystemID,sSystemName,lParentSystemID"
                strPathSQL += " FROM tblSystem"
                strPathSQL = strPathSQL & " WHERE lSystemID = " & ParentSystemID

                dsPath = DAO.QueryWithDataset(strPathSQL, "tSystemPath")
                For Each drPath In dsPath.Tables(0).Rows
                    strSystemPath = "\" & drPath("sSystemName") & strSystemPath
                    ParentSystemID = IIf(IsDBNull(drPath("lParentSystemID")), 0, drPath("lParentSystemID"))
                Next
            End While
            tInfo.SystemPath = strSystemPath
            tInfo.FullPath = tInfo.SystemPath & "\" & tInfo.ParentNameOfTest & "\" & tInfo.TestName

            ' The parent part of the alias is "con" plus the controller ID when that ID is
            ' positive. Otherwise it is "man" plus a positive manual test group ID, and otherwise
            ' it is empty.
            If IsNumeric(tInfo.ControllerID) AndAlso tInfo.ControllerID > 0 Then
                tInfo.ParentNameAlias = "con" & tInfo.ControllerID
            ElseIf IsNumeric(tInfo.ManualTestGroupID) AndAlso tInfo.ManualTestGroupID > 0 Then
                tInfo.ParentNameAlias = "man" & tInfo.ManualTestGroupID
            Else
                tInfo.ParentNameAlias = String.Empty
            End If
            ' A numeric channel gets an R prefix, so channel 3 on controller 1 gives R3_con1, or
            ' R3max_con1 for a test whose name ends in Maximum. The formula text must use this
            ' exact alias.
            tInfo.TestAlias = IIf(IsNumeric(tInfo.Channel), "R", "") & UCase(tInfo.Channel) & LCase(tInfo.MinMaxAvg) & "_" & tInfo.ParentNameAlias
        Finally
            DAO.CloseConnection()
        End Try
        DAO = Nothing
        Return tInfo

    End Function
    ''' <summary>
    ''' Called from the constructor; a second call would add every character again.
    ''' </summary>
    Private Sub SetAllowedChars()
        AllowedFormulaChars.Add("a")
        AllowedFormulaChars.Add("b")
        AllowedFormulaChars.Add("c")
        AllowedFormulaChars.Add("d")
        AllowedFormulaChars.Add("e")
        AllowedFormulaChars.Add("f")
        AllowedFormulaChars.Add("g")
        AllowedFormulaChars.Add("h")
        AllowedFormulaChars.Add("i")
        AllowedFormulaChars.Add("j")
        AllowedFormulaChars.Add("k")
        AllowedFormulaChars.Add("l")
        AllowedFormulaChars.Add("m")
        AllowedFormulaChars.Add("n")
        AllowedFormulaChars.Add("o")
        AllowedFormulaChars.Add("p")
        AllowedFormulaChars.Add("q")
        AllowedFormulaChars.Add("r")
        AllowedFormulaChars.Add("s")
        AllowedFormulaChars.Add("t")
        AllowedFormulaChars.Add("u")
        AllowedFormulaChars.Add("v")
        AllowedFormulaChars.Add("w")
        AllowedFormulaChars.Add("x")
        AllowedFormulaChars.Add("y")
        AllowedFormulaChars.Add("z")
        AllowedFormulaChars.Add("A")
        AllowedFormulaChars.Add("B")
        AllowedFormulaChars.Add("C")
        AllowedFormulaChars.Add("D")
        AllowedFormulaChars.Add("E")
        AllowedFormulaChars.Add("F")
        AllowedFormulaChars.Add("G")
        AllowedFormulaChars.Add("H")
        AllowedFormulaChars.Add("I")
        AllowedFormulaChars.Add("J")
        AllowedFormulaChars.Add("K")
        AllowedFormulaChars.Add("L")
        AllowedFormulaChars.Add("M")
        AllowedFormulaChars.Add("N")
        AllowedFormulaChars.Add("O")
        AllowedFormulaChars.Add("P")
        AllowedFormulaChars.Add("Q")
        AllowedFormulaChars.Add("R")
        AllowedFormulaChars.Add("S")
        AllowedFormulaChars.Add("T")
        AllowedFormulaChars.Add("U")
        AllowedFormulaChars.Add("V")
        AllowedFormulaChars.Add("W")
        AllowedFormulaChars.Add("X")
        AllowedFormulaChars.Add("Y")
        AllowedFormulaChars.Add("Z")
        AllowedFormulaChars.Add("0")
        AllowedFormulaChars.Add("1")
        AllowedFormulaChars.Add("2")
        AllowedFormulaChars.Add("3")
        AllowedFormulaChars.Add("4")
        AllowedFormulaChars.Add("5")
        AllowedFormulaChars.Add("6")
        AllowedFormulaChars.Add("7")
        AllowedFormulaChars.Add("8")
        AllowedFormulaChars.Add("9")
        AllowedFormulaChars.Add("^")
        AllowedFormulaChars.Add("*")
        AllowedFormulaChars.Add("(")
        AllowedFormulaChars.Add(")")
        AllowedFormulaChars.Add("-")
        AllowedFormulaChars.Add("+")
        AllowedFormulaChars.Add("/")
        AllowedFormulaChars.Add(".")
        AllowedFormulaChars.Add(" ")
        AllowedFormulaChars.Add("_")
    End Sub

    ''' <summary>
    ''' Fills AllowedFormulaChars so it is ready before any caller reads it.
    ''' </summary>
    Public Sub New()
        SetAllowedChars()
    End Sub

End Class
