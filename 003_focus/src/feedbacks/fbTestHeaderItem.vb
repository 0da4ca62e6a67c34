' Holds the identity of a test header, made of a school level, a subject code and a test-subject
' code, plus a display name used when importing. HeaderKey combines the school code and
' SubjectCode into a lookup key. setNameForImport builds the import name from the school kind,
' level, subject name looked up by TestSubjectCode, and a fixed suffix. NameForImport stays empty
' until setNameForImport has been called.
Imports focus.students
Imports System.Data.OleDb
Namespace feedbacks
Public Class fbTestHeaderItem
    Private vSchLvl As schoolLevelItem = Nothing  '学校名とレベル
    Private vSubjectCode As Integer = 0            '科目＆テスト名区分
    Private vNameForImport As String = String.Empty     'インポート時の名称、ａ：”本校小学ｎ年国語”
    Private vTestSubjectCode As Integer = 0         'テストコード用科目コード

    Public Sub New()
    End Sub

    Public Property SchLvl() As schoolLevelItem
        Get
            Return vSchLvl
        End Get
        Set(ByVal Value As schoolLevelItem)
            vSchLvl = Value
        End Set
    End Property

    Public Property SubjectCode() As Integer
        Get
            Return vSubjectCode
        End Get
        Set(ByVal Value As Integer)
            vSubjectCode = Value
        End Set
    End Property

    Public ReadOnly Property HeaderKey() As String
        Get
            Dim sbObj As System.Text.StringBuilder = Nothing
            Dim rtn_str As String
            Try
                sbObj = New System.Text.StringBuilder
                ' Without a school level the key is just ":" and the subject code, e.g. ":15".
                If Not (vSchLvl Is Nothing) Then
                    sbObj.Append(CInt(vSchLvl.SchCode).ToString)
                End If
                sbObj.Append(":")
                sbObj.Append(vSubjectCode.ToString)
                rtn_str = sbObj.ToString
            Catch ex As Exception
                Throw ex
            End Try
            Return rtn_str
        End Get
    End Property

    Public ReadOnly Property NameForImport() As String
        Get
            Return vNameForImport
        End Get
    End Property

    Public Property TestSubjectCode() As Integer
        Get
            Return vTestSubjectCode
        End Get
        Set(ByVal pVal As Integer)
            vTestSubjectCode = pVal
        End Set
    End Property


    Public Sub setNameForImport(ByVal pConn As OleDbConnection, ByVal pFixedName As String)
        Dim sbObj As System.Text.StringBuilder = Nothing
        Dim ts As fbTestSubject = Nothing
        Try
            sbObj = New System.Text.StringBuilder
            ' SchLvl must be set before this call, or reading SchCode raises an exception that is
            ' rethrown. A code outside the three cases adds no prefix.
            Select Case vSchLvl.SchCode
                Case schoolLevelItem.SCHOOL_CODE.Primary
                    sbObj.Append("小")
                Case schoolLevelItem.SCHOOL_CODE.Junior
                    sbObj.Append("中")
                Case schoolLevelItem.SCHOOL_CODE.High
                    sbObj.Append("高")
            End Select

            sbObj.Append(vSchLvl.Level.ToString)
            ' Uses TestSubjectCode, not SubjectCode. If no subject is found, its name is left out,
            ' so Primary level 3 with suffix "テスト" gives "小3テスト".
            ts = fbTestSubject.getTestSubject(pConn, vTestSubjectCode)
            If Not ts Is Nothing Then
                sbObj.Append(ts.SubjectName)
            End If
            sbObj.Append(pFixedName)

            vNameForImport = sbObj.ToString
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


End Class
End Namespace
