' Describes one student's placement at one school level (school code, class name, sheet number)
' and maps each level to the column names used in the fb_student table. getJ3Year converts a year
' at a given level into the year the cohort is at Junior3, the value stored in j3year.
' getClassFieldName produces the per-level column names that fbStudentItem reads, and Key is the
' lookup key that fbStudentItem uses for its per-level items.
Namespace feedbacks
Public Class fbStudentClassItem
    Private vSchoolLevel As SCHOOL_LEVEL = SCHOOL_LEVEL.Primary1
    Private vSchoolCode As String = String.Empty
    Private vClassName As String = String.Empty
    Private vSheetNo As Integer = 0

    ''' <summary>
    ''' Primary grades use 1 to 6 and junior grades 11 to 13. The gap is what lets the code split
    ''' the two with a "less than 11" test.
    ''' </summary>
    Public Enum SCHOOL_LEVEL
        ErrorRaised = -1
        Primary1 = 1
        Primary2 = 2
        Primary3 = 3
        Primary4 = 4
        Primary5 = 5
        Primary6 = 6
        Junior1 = 11
        Junior2 = 12
        Junior3 = 13
    End Enum

    Public Enum DATA_TYPE
        Level = 0
        ClassName = 1
        SheetNo = 2
    End Enum
    Public Property SchoolLevel() As SCHOOL_LEVEL
        Get
            Return vSchoolLevel
        End Get
        Set(ByVal pSchoolLevel As SCHOOL_LEVEL)
            vSchoolLevel = pSchoolLevel
        End Set
    End Property

    Public Property SchoolCode() As String
        Get
            Return vSchoolCode
        End Get
        Set(ByVal pSchoolCode As String)
            vSchoolCode = pSchoolCode
        End Set
    End Property
    Public Property ClassName() As String
        Get
            Return vClassName
        End Get
        Set(ByVal pClassName As String)
            vClassName = pClassName
        End Set
    End Property

    Public Property SheetNo() As Integer
        Get
            Return vSheetNo
        End Get
        Set(ByVal pSheetNo As Integer)
            vSheetNo = pSheetNo
        End Set
    End Property
    Public ReadOnly Property Key() As String
        Get
            ' Two-digit level, e.g. Primary3 gives "03" and Junior2 gives "12".
            Return CInt(vSchoolLevel).ToString("00")
        End Get
    End Property

    Public Shared Function getJ3Year(ByVal pSchoolLevel As SCHOOL_LEVEL, ByVal pYear As Integer) As Integer
        Dim diff As Integer = 0
        Try
            If pSchoolLevel < 11 Then
                ' Offset to Junior3, counted as grade 9: Primary4 in 2020 gives 2020 + 5 = 2025.
                ' For juniors, Junior1 in 2020 gives 2020 + 2 = 2022, and Junior3 adds nothing.
                diff = 9 - pSchoolLevel
            Else
                diff = 13 - pSchoolLevel
            End If
            Return pYear + diff
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function getClassFieldName(ByVal pSchoolLevel As SCHOOL_LEVEL, ByVal pDataDiv As DATA_TYPE) As String
        Dim sbObj As System.Text.StringBuilder = Nothing
        Dim diff As Integer = 0
        Dim rtn_str As String
        Try
            sbObj = New System.Text.StringBuilder
            If pSchoolLevel < 11 Then
                sbObj.Append("s")
            Else
                sbObj.Append("j")
                ' Junior levels are renumbered 1 to 3 in column names, so Junior2 (12) becomes
                ' "j2".
                diff = -10
            End If
            sbObj.Append((pSchoolLevel + diff).ToString)
            ' Primary3 with ClassName gives "s3_c_code", and Junior2 with SheetNo gives "j2_no". A
            ' DATA_TYPE outside the three cases leaves only the prefix and number, e.g. "s3".
            Select Case pDataDiv
                Case DATA_TYPE.Level
                    sbObj.Append("_s_code")
                Case DATA_TYPE.ClassName
                    sbObj.Append("_c_code")
                Case DATA_TYPE.SheetNo
                    sbObj.Append("_no")
            End Select
            rtn_str = sbObj.ToString()
        Catch ex As Exception
            Throw ex
        End Try
        Return rtn_str

    End Function
End Class
End Namespace
