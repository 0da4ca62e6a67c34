' Loads students of one cohort from fb_student, each with a set of fbStudentClassItem entries, one
' per school level. The cohort is identified by j3year, which is computed from a calendar year and
' level through fbStudentClassItem.getJ3Year. Column names for a level come from
' getClassFieldName. getAllData keys each student by getStudentKey, so getItem must fill
' ClassItems before that key can be built. getClassName reverses the year arithmetic to find a
' student's class for a given year.
Imports System.Data.OleDb

Namespace feedbacks
Public Class fbStudentItem
    Private vUnqCode As String = String.Empty
    Private vStName As String = String.Empty
    Private vSex As SEX_DIV = SEX_DIV.Male
    Private vJ3year As Integer = 0
    Private vClassItems As System.Collections.Specialized.OrderedDictionary = Nothing

    Public Enum SEX_DIV
        Male = 1
        Female = 2
    End Enum
    Public Property UnqCode() As String
        Get
            Return vUnqCode
        End Get
        Set(ByVal Value As String)
            vUnqCode = Value
        End Set
    End Property
    Public Property StName() As String
        Get
            Return vStName
        End Get
        Set(ByVal Value As String)
            vStName = Value
        End Set
    End Property
    Public Property Sex() As SEX_DIV
        Get
            Return vSex
        End Get
        Set(ByVal Value As SEX_DIV)
            vSex = Value
        End Set
    End Property
    Public Property J3Year() As Integer
        Get
            Return vJ3year
        End Get
        Set(ByVal Value As Integer)
            vJ3year = Value
        End Set
    End Property
    Public Property ClassItems() As System.Collections.Specialized.OrderedDictionary
        Get
            Return vClassItems
        End Get
        Set(ByVal Value As System.Collections.Specialized.OrderedDictionary)
            vClassItems = Value
        End Set
    End Property

    Public Shared Function getClassItems(ByVal pConn As OleDbConnection, ByVal pYear As Integer, _
    ByVal pSchoolLevel As fbStudentClassItem.SCHOOL_LEVEL) As System.Collections.ArrayList
        Dim fbCmd As OleDbCommand = Nothing
        Dim fbDr As OleDbDataReader = Nothing
        Dim rtn_col As System.Collections.ArrayList = Nothing
        Dim sb As System.Text.StringBuilder = Nothing
        Dim fName As String = String.Empty
        Try
            ' The column name is built only from enum values and fixed text, which is what makes
            ' splicing it into the SQL text possible.
            fName = fbStudentClassItem.getClassFieldName(pSchoolLevel, fbStudentClassItem.DATA_TYPE.ClassName)
            fbCmd = pConn.CreateCommand()
            sb = New System.Text.StringBuilder
            sb.Append("SELECT DISTINCT ").Append(fName)
            sb.Append(" FROM fb_student WHERE ")
            sb.Append("j3year = @p_j3year ")
            sb.Append("ORDER BY ").Append(fName)
            fbCmd.CommandText = sb.ToString()
            fbCmd = setDbParameter(fbCmd, "p_j3year", _
                        fbStudentClassItem.getJ3Year(pSchoolLevel, pYear))
            fbDr = fbCmd.ExecuteReader()
            rtn_col = New System.Collections.ArrayList
            While fbDr.Read
                ' One entry per distinct class name at that level, sorted by the same column.
                rtn_col.Add(getDataFromDataReader(fbDr, fName, True, String.Empty))
            End While
            Return rtn_col
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(fbDr, fbCmd)
        End Try

    End Function

    Public Shared Function getAllData(ByVal pConn As OleDbConnection, ByVal pYear As Integer, _
                ByVal pSchoolLevel As fbStudentClassItem.SCHOOL_LEVEL, _
                Optional ByVal pClassName As String = "") As System.Collections.Specialized.OrderedDictionary
        Dim fbCmd As OleDbCommand = Nothing
        Dim fbDr As OleDbDataReader = Nothing
        Dim rtn_col As System.Collections.Specialized.OrderedDictionary = Nothing
        Dim sb As System.Text.StringBuilder = Nothing
        Dim fName As String = String.Empty
        Dim studentItem As fbStudentItem = Nothing
        Try
            fName = fbStudentClassItem.getClassFieldName(pSchoolLevel, fbStudentClassItem.DATA_TYPE.ClassName)
            fbCmd = pConn.CreateCommand()
            sb = New System.Text.StringBuilder
            sb.Append("SELECT * ")
            sb.Append("FROM fb_student WHERE ")
            sb.Append("j3year = @p_j3year ")
            ' Added before the optional class parameter, matching the order of the placeholders,
            ' because OleDb binds by position.
            fbCmd = setDbParameter(fbCmd, "p_j3year", _
                        fbStudentClassItem.getJ3Year(pSchoolLevel, pYear))
            ' An empty class name leaves out the class filter and returns the whole cohort. The
            ' parameter is named after the column, e.g. "p_s3_c_code".
            If Not pClassName = String.Empty Then
                sb.Append("AND ").Append(fName)
                sb.Append(" = @p_").Append(fName)
                fbCmd = setDbParameter(fbCmd, "p_" & fName, pClassName)
            End If
            ' The leading space is needed because the class clause ends without one.
            sb.Append(" ORDER BY unq_code ")
            fbCmd.CommandText = sb.ToString()


            fbDr = fbCmd.ExecuteReader()
            rtn_col = New System.Collections.Specialized.OrderedDictionary
            While fbDr.Read
                studentItem = getItem(fbDr)
                ' OrderedDictionary.Add throws if two students produce the same class-sheet-code
                ' key, which ends the whole load through the Catch.
                rtn_col.Add(studentItem.getStudentKey(pYear, pSchoolLevel), studentItem)
            End While
            Return rtn_col
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(fbDr, fbCmd)
        End Try
    End Function

    Private Shared Function getItem(ByVal pDr As OleDbDataReader) As fbStudentItem
        Dim rtn_item As fbStudentItem = Nothing
        Dim isFound As Boolean = False
        Dim studentClassItem As fbStudentClassItem = Nothing

        Try
            rtn_item = New fbStudentItem
            rtn_item.UnqCode = _
                getDataFromDataReader(pDr, "unq_code", False, String.Empty)
            rtn_item.StName = _
                getDataFromDataReader(pDr, "st_name", True, String.Empty)
            rtn_item.Sex = CType(getDataFromDataReader( _
                pDr, "st_sex", False, fbStudentItem.SEX_DIV.Male), fbStudentItem.SEX_DIV)
            rtn_item.J3Year = getDataFromDataReader(pDr, "j3year", True, 0)
            rtn_item.ClassItems = New System.Collections.Specialized.OrderedDictionary
            Dim sclItem As fbStudentClassItem.SCHOOL_LEVEL
            ' Every level except ErrorRaised gets an item, so each student holds nine entries (s1
            ' to s6 and j1 to j3), read from the columns named by getClassFieldName.
            For Each sclItem In [Enum].GetValues(GetType(fbStudentClassItem.SCHOOL_LEVEL))
                If Not sclItem = fbStudentClassItem.SCHOOL_LEVEL.ErrorRaised Then
                    studentClassItem = New fbStudentClassItem
                    studentClassItem.SchoolLevel = sclItem
                    studentClassItem.SchoolCode = getDataFromDataReader( _
                        pDr, fbStudentClassItem.getClassFieldName(sclItem, _
                        fbStudentClassItem.DATA_TYPE.Level), True, String.Empty)
                    studentClassItem.SheetNo = getDataFromDataReader( _
                        pDr, fbStudentClassItem.getClassFieldName(sclItem, _
                        fbStudentClassItem.DATA_TYPE.SheetNo), True, 0)
                    studentClassItem.ClassName = getDataFromDataReader( _
                        pDr, fbStudentClassItem.getClassFieldName(sclItem, _
                        fbStudentClassItem.DATA_TYPE.ClassName), True, String.Empty)
                    ' Stored under the two-digit Key ("01" to "13"), the format that getStudentKey
                    ' and getClassName use to look items up.
                    rtn_item.ClassItems.Add(studentClassItem.Key, studentClassItem)
                End If
            Next
            Return rtn_item
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    'フォルダー名、印刷時のファイル名用のKEY値を返す
    Public Function getStudentKey(ByVal pYear As Integer, ByVal pSchoolLevel As fbStudentClassItem.SCHOOL_LEVEL) As String
        Dim sbObj As System.Text.StringBuilder = Nothing
        Dim ctmp As fbStudentClassItem = Nothing
        Try
            ' The level must have an item in ClassItems. A missing key gives Nothing, and the next
            ' line then raises NullReferenceException, which is rethrown.
            ctmp = CType(vClassItems(CInt(pSchoolLevel).ToString("00")), fbStudentClassItem)
            sbObj = New System.Text.StringBuilder
            sbObj.Append(ctmp.ClassName).Append("-")
            ' Class "A", sheet 7 and code "1234" give "A-007-1234".
            sbObj.Append(ctmp.SheetNo.ToString("000")).Append("-")
            sbObj.Append(vUnqCode)
            Return sbObj.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '学年(12年生とか７年生)からクラス名を返す
    Public Function getClassName(ByVal pYear As Integer) As String
        Dim diff As Integer = 0
        Dim lvl As fbStudentClassItem.SCHOOL_LEVEL = fbStudentClassItem.SCHOOL_LEVEL.ErrorRaised
        Try
            ' Gives the grade counted 1 to 9 from the cohort's Junior3 year: with J3Year 2025, the
            ' year 2022 gives 6.
            diff = pYear - vJ3year + 9
            If diff < 7 Then
                lvl = CType(diff, fbStudentClassItem.SCHOOL_LEVEL)
            Else
                ' Grades 7 to 9 become 11 to 13 (Junior1 to Junior3); 2024 with J3Year 2025 gives
                ' 8, then 12. A year outside the nine grades gives a key such as "00" or "14" that
                ' has no item, so reading ClassName raises NullReferenceException.
                lvl = CType(diff + 4, fbStudentClassItem.SCHOOL_LEVEL)
            End If
            Return CType(vClassItems(CInt(lvl).ToString("00")), fbStudentClassItem).ClassName
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
