' Models a school type and grade pair and converts it between four forms: the enum plus an
' integer, a two-digit numeric code, a Japanese display label, and combo box entries. Key and
' getSchLevelCode encode the pair as school×10+grade, and getSchoolLevelFromInt decodes it.
' getSchoolLevelName builds labels that getSchoolCode and getLevelCode parse back. The combo box
' builders keep an ArrayList in the control's Tag that runs parallel to its Items, so a selected
' index can be mapped back to the item. The Level setter validates against SchCode, so SchCode
' must always be assigned first.
Imports System.Data.OleDb

Namespace students
    Public Class schoolLevelItem
        ''' <summary>
        ''' The numeric values matter: Primary through Other (0 to 3) become the tens digit of the
        ''' level code, and the loops below walk codes 0 to 3 as integers.
        ''' </summary>
        Enum SCHOOL_CODE As Integer
            All = -2
            UnDefined = -1
            Primary = 0
            Junior = 1
            High = 2
            Other = 3
        End Enum
        Public Const LIMIT_PRIMARY_LEVEL As Integer = 6
        Public Const LIMIT_JUNIOR_LEVEL As Integer = 3
        Public Const LIMIT_HIGH_LEVEL As Integer = 4
        Public Const LIMIT_OTHER_LEVEL As Integer = 3
#Region "Variable Declaration"
        ''' <summary>
        ''' A new item starts as Other, so a Level assigned before SchCode is checked against the 1
        ''' to 3 range.
        ''' </summary>
        Protected vSchCode As SCHOOL_CODE = SCHOOL_CODE.Other
        Protected vLevel As Integer = 0
#End Region
#Region "Property Declaration"
        ''' <summary>
        ''' プロパティSchCode
        ''' </summary>
        Public Property SchCode() As SCHOOL_CODE
            Get
                Return Me.vSchCode
            End Get
            Set(ByVal value As SCHOOL_CODE)
                Me.vSchCode = value
            End Set
        End Property
        ''' <summary>
        ''' プロパティLevel
        ''' </summary>
        Public Property Level() As Integer
            Get
                Return Me.vLevel
            End Get
            Set(ByVal value As Integer)
                ' Each school type has its own valid grade range. For example, Primary accepts 1
                ' to 6, so a value of 7 or 0 throws. For All and UnDefined any value is accepted,
                ' including the -1 that the list builders use.
                Dim isErrorFlg As Boolean = True
                Select Case SchCode
                    Case SCHOOL_CODE.Primary
                        If value >= 1 AndAlso value <= LIMIT_PRIMARY_LEVEL Then
                            isErrorFlg = False
                        End If
                    Case SCHOOL_CODE.Junior
                        If value >= 1 AndAlso value <= LIMIT_JUNIOR_LEVEL Then
                            isErrorFlg = False
                        End If
                    Case SCHOOL_CODE.High
                        ' High only checks the lower bound, so grade 4 can be stored (shown as
                        ' 卒業生), as can any value above it.
                        If value >= 1 Then
                            isErrorFlg = False
                        End If
                    Case SCHOOL_CODE.Other
                        If value >= 1 AndAlso value <= LIMIT_OTHER_LEVEL Then
                            isErrorFlg = False
                        End If
                    Case SCHOOL_CODE.All
                        isErrorFlg = False
                    Case SCHOOL_CODE.UnDefined
                        isErrorFlg = False
                End Select
                ' On failure the exception is thrown before vLevel is written, so the previous
                ' grade is kept.
                If isErrorFlg = True Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 10, False, "学校と学年に整合性エラーがありました。学年=[" & CInt(SchCode).ToString & "] 学年=[" & value.ToString & "]", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If
                Me.vLevel = value
            End Set
        End Property
        ''' <summary>
        ''' プロパティKey
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                ' Formats the school×10+grade code with two digits. For example, Primary grade 5
                ' gives 5, shown as "05", and High grade 3 gives "23".
                Return Me.getSchLevelCode.ToString("00")
            End Get
        End Property
#End Region
#Region "Constructor"
        Public Sub New()

        End Sub
        Public Sub New(ByVal pSchCode As SCHOOL_CODE, ByVal pLevel As Integer)
            MyBase.New()
            Me.SchCode = pSchCode
            Me.Level = pLevel
        End Sub
#End Region
#Region "Function"
        Public Shared Function getSchoolLevelName(ByVal pSchCode As SCHOOL_CODE, ByVal pLevel As Integer) As String
            Dim retVal As String = String.Empty

            ' High grades above 3 are labelled 卒業生 with no school prefix. getSchoolCode and
            ' getLevelCode map this label back to High and 4.
            If pSchCode = SCHOOL_CODE.High AndAlso pLevel > 3 Then
                Return "卒業生"
            End If

            retVal = getSchoolName(pSchCode)

            ' A grade below 1, as on the All and UnDefined entries, yields the school name alone.
            ' Otherwise Junior grade 2 becomes "中学 2年".
            If pLevel < 1 Then
                Return retVal
            End If
            Return retVal & " " & pLevel.ToString & "年"
        End Function
        Public Shared Function getSchoolName(ByVal pSchCode As SCHOOL_CODE) As String
            Select Case pSchCode
                Case SCHOOL_CODE.Primary
                    Return "小学"
                Case SCHOOL_CODE.Junior
                    Return "中学"
                Case SCHOOL_CODE.High
                    Return "高校"
                Case SCHOOL_CODE.Other
                    Return "その他"
                Case SCHOOL_CODE.All
                    Return "すべて"
                Case SCHOOL_CODE.UnDefined
                    Return "その他"
                Case Else
                    Return "その他"
            End Select
        End Function
        ''' <summary>
        ''' Matches on the label's prefix, in the order shown, so it accepts labels produced by
        ''' getSchoolLevelName, such as "中学 2年".
        ''' </summary>
        Public Shared Function getSchoolCode(ByVal s As String) As SCHOOL_CODE
            If s.IndexOf("小学") = 0 Then
                Return SCHOOL_CODE.Primary
            End If
            If s.IndexOf("中学") = 0 Then
                Return SCHOOL_CODE.Junior
            End If
            If s.IndexOf("高校") = 0 Then
                Return SCHOOL_CODE.High
            End If
            If s.IndexOf("その他") = 0 Then
                Return SCHOOL_CODE.Other
            End If
            If s.IndexOf("すべて") = 0 Then
                Return SCHOOL_CODE.All
            End If
            If s.IndexOf("卒業生") = 0 Then
                Return SCHOOL_CODE.High
            End If
        End Function
        Public Shared Function getLevelCode(ByVal s As String) As Integer
            ' Reads only the single character just before 年. For "小学 5年" that character is "5",
            ' giving 5. A non-digit there returns 0.
            If s.IndexOf("年") > 0 Then
                If IsNumeric(s.Substring(s.IndexOf("年") - 1, 1)) Then
                    Return Integer.Parse(s.Substring(s.IndexOf("年") - 1, 1))
                Else
                    Return 0
                End If
            End If
            ' Inverse of the label that getSchoolLevelName gives High grade 4.
            If s = "卒業生" Then
                Return 4
            End If
        End Function
        ''' <summary>
        ''' 年度リストコンボボックスをセットアップ
        ''' </summary>
        Public Shared Function initializeComboBox(ByVal pCmb As ComboBox, ByVal allowAll As Boolean, ByVal allowUndefined As Boolean) As ComboBox
            Dim lst As ArrayList = Nothing
            Dim sc As Integer = 0
            Dim lmt As Integer = 0
            Dim lc As Integer = 0

            Try

                ' The list is built first and then the display strings, so Items(i) is always the
                ' label of Tag(i). All and UnDefined come first when they are allowed.
                pCmb.Items.Clear()
                lst = New ArrayList

                If allowAll Then

                    Dim itm As New schoolLevelItem
                    itm.SchCode = schoolLevelItem.SCHOOL_CODE.All
                    itm.Level = -1
                    lst.Add(itm)

                End If
                If allowUndefined Then
                    Dim itm As New schoolLevelItem
                    itm.SchCode = schoolLevelItem.SCHOOL_CODE.UnDefined
                    itm.Level = -1
                    lst.Add(itm)
                End If

                ' Junior and Other both use LIMIT_OTHER_LEVEL (3). Together with Primary's 6 and
                ' High's 4, this gives 16 entries before any optional ones.
                For sc = 0 To 3
                    Select Case sc
                        Case SCHOOL_CODE.Primary   '[Primary = 0 ]
                            lmt = schoolLevelItem.LIMIT_PRIMARY_LEVEL
                        Case SCHOOL_CODE.High  '[High = 2]
                            lmt = schoolLevelItem.LIMIT_HIGH_LEVEL
                        Case Else  'Junior [Junior = 1,Other = 3]
                            lmt = schoolLevelItem.LIMIT_OTHER_LEVEL
                    End Select
                    For lc = 1 To lmt
                        Dim itm As New schoolLevelItem
                        ' SchCode is assigned before Level so that the setter validates lc against
                        ' the right school type.
                        itm.SchCode = CType(sc, schoolLevelItem.SCHOOL_CODE)
                        itm.Level = lc
                        lst.Add(itm)
                    Next

                Next

                For Each itm As schoolLevelItem In lst
                    pCmb.Items.Add(getSchoolLevelName(itm.SchCode, itm.Level))
                Next
                ' Callers can recover the selected schoolLevelItem through the Tag list at the
                ' combo box's SelectedIndex.
                pCmb.Tag = lst
                If pCmb.Items.Count > 0 Then
                    ' An empty list leaves nothing selected (-1). Otherwise the first entry is
                    ' selected.
                    pCmb.SelectedIndex = 0
                Else
                    pCmb.SelectedIndex = -1
                End If
                Return pCmb
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        Public Shared Function getAllData(ByVal allowAll As Boolean, ByVal allowUndefined As Boolean) As ArrayList
            Dim lst As ArrayList = Nothing
            Dim sc As Integer = 0
            Dim lmt As Integer = 0
            Dim lc As Integer = 0

            Try

                ' Builds the same items as initializeComboBox without a control, but here
                ' UnDefined is added after the school grades, not before them.
                lst = New ArrayList

                If allowAll Then
                    Dim itm As New schoolLevelItem
                    itm.SchCode = schoolLevelItem.SCHOOL_CODE.All
                    itm.Level = -1
                    lst.Add(itm)
                End If

                For sc = 0 To 3
                    Select Case sc
                        Case SCHOOL_CODE.Primary    '[Primary = 0 ]
                            lmt = schoolLevelItem.LIMIT_PRIMARY_LEVEL
                        Case SCHOOL_CODE.High   '[High = 2]
                            lmt = schoolLevelItem.LIMIT_HIGH_LEVEL
                        Case Else   'Junior [Junior = 1,Other = 3]
                            lmt = schoolLevelItem.LIMIT_OTHER_LEVEL
                    End Select
                    For lc = 1 To lmt
                        Dim itm As New schoolLevelItem
                        itm.SchCode = CType(sc, schoolLevelItem.SCHOOL_CODE)
                        itm.Level = lc
                        lst.Add(itm)
                    Next
                Next

                If allowUndefined Then
                    Dim itm As New schoolLevelItem
                    itm.SchCode = schoolLevelItem.SCHOOL_CODE.UnDefined
                    itm.Level = -1
                    lst.Add(itm)
                End If
                Return lst
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function getSchLevelCode() As Integer
            Try
                ' Produces the same code that Key formats. All with level -1 gives -2×10-1 = -21.
                Return CType(Me.vSchCode, Integer) * 10 + vLevel
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Reverses the level code. For example, 23 falls in 21 to 24 and gives High grade 3.
        ''' </summary>
        Public Shared Function getSchoolLevelFromInt(ByVal pValue As Integer) As schoolLevelItem
            Dim dst As schoolLevelItem = Nothing
            Try
                dst = New schoolLevelItem
                Select Case pValue
                    Case 1 To 6
                        dst.SchCode = schoolLevelItem.SCHOOL_CODE.Primary
                        dst.Level = pValue
                    Case 11 To 13
                        dst.SchCode = schoolLevelItem.SCHOOL_CODE.Junior
                        dst.Level = pValue - 10
                    Case 21 To 24
                        dst.SchCode = schoolLevelItem.SCHOOL_CODE.High
                        dst.Level = pValue - 20
                    Case 31 To 33
                        dst.SchCode = schoolLevelItem.SCHOOL_CODE.Other
                        dst.Level = pValue - 30
                    ' Any other value, including 0, gives UnDefined and leaves Level at its
                    ' default of 0.
                    Case Else
                        dst.SchCode = schoolLevelItem.SCHOOL_CODE.UnDefined
                End Select
                Return dst
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' クラス名のリストコンボボックスをセットアップ
        ''' </summary>
        Public Shared Function initializeClassComboBox(ByVal pConn As OleDbConnection, ByVal pCmb As ComboBox, ByVal pSchLvl As schoolLevelItem, ByVal pAllowAll As Boolean) As ComboBox
            Dim dst As ComboBox = Nothing
            Dim wrkTxt As String
            Try

                dst = pCmb
                dst.Tag = Nothing
                ' A fresh ArrayList in Tag mirrors Items entry by entry, so index i identifies the
                ' same text in both.
                dst.Tag = New ArrayList
                dst.Items.Clear()

                ' When allowed, the "すべて" choice is placed first, ahead of the class names.
                If pAllowAll Then
                    DirectCast(dst.Tag, ArrayList).Add("すべて")
                    dst.Items.Add("すべて")
                End If

                ' Class names come from studentItem.getClasses for the given connection and school
                ' level. They are added to Items and Tag in the same order.
                For Each wrkTxt In studentItem.getClasses(pConn, pSchLvl)
                    dst.Items.Add(wrkTxt)
                    DirectCast(dst.Tag, ArrayList).Add(wrkTxt)
                Next

                Return dst

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
    End Class
End Namespace
