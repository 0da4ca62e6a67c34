Imports System.text
Imports focus.students
Imports focus.subjects

Namespace students

''' <summary>
''' Plain holder for one student's details, with no validation or database access. Every string
''' field starts as an empty string rather than Nothing, and the derived properties below rely on
''' that.
''' </summary>
Public Class studentProperties

#Region "メンバ変数"
    ''' <summary>
    ''' With these empty defaults, a new instance reads NameKana and NameAlpha as a single space " "
    ''' and Zip as an empty string.
    ''' </summary>
    Private vUnqCode As String = String.Empty
    Private vName As String = String.Empty
    ''' <summary>
    ''' Unlike the fields around it, this one has no initializer, so it holds the default of
    ''' schoolLevelItem until SchoolLevel is assigned.
    ''' </summary>
    Private vSchoolLevel As schoolLevelItem
    Private vClassName As String = String.Empty
    ''' <summary>
    ''' Numeric fields such as this one start at 0, so a new instance reports sheet 0 until a caller
    ''' sets it, and 0 then looks the same as an assigned 0.
    ''' </summary>
    Private vSheetNo As Integer = 0
    Private vSex As Integer = 0

    ''' <summary>
    ''' The room code and room name are stored separately and set through independent properties, so
    ''' nothing in this class keeps them consistent with each other.
    ''' </summary>
    Private vRoomCode As Integer = 0
    Private vRoomName As String = String.Empty

    Private vSchoolCode As String = String.Empty
    Private vSchoolName As String = String.Empty
    Private vPersonCode As String = String.Empty
    Private vLname As String = String.Empty
    Private vFname As String = String.Empty
    Private vLnameKana As String = String.Empty
    Private vFnameKana As String = String.Empty
    Private vLnameAlpha As String = String.Empty
    Private vFnameAlpha As String = String.Empty
    ''' <summary>
    ''' The printed name is stored as given and is never built from Lname, Fname or the kana and
    ''' alpha parts, so changing those leaves it as it was.
    ''' </summary>
    Private vNamePrint As String = String.Empty
    ''' <summary>
    ''' The two postal-code halves are kept apart and joined only when Zip is read.
    ''' </summary>
    Private vZip1 As String = String.Empty
    Private vZip2 As String = String.Empty
    Private vAddress As String = String.Empty
    Private vTel As String = String.Empty
    Private vSeqNo As String = String.Empty
    Private vDiv As Integer = 0
    Private vParentName As String = String.Empty
    Private vMemo1 As String = String.Empty
    Private vMemo2 As String = String.Empty
    ''' <summary>
    ''' Nothing here is the default Date value, so an unset stop date cannot be told apart from one
    ''' explicitly set to that default.
    ''' </summary>
    Private vStopDate As Date = Nothing
    ''' <summary>
    ''' A new instance counts as active, and this flag is not tied to vStopDate, so setting a stop
    ''' date leaves it True unless a caller clears it.
    ''' </summary>
    Private vIsActive As Boolean = True
    Private vProgressCode As Integer = 0
    ''' <summary>
    ''' The three comment texts are independent strings, and no property here picks one of them from
    ''' ProgressCode or any other field.
    ''' </summary>
    Private vCommentPerfect As String = String.Empty
    Private vCommentPassed As String = String.Empty
    Private vCommentRejected As String = String.Empty
    ''' <summary>
    ''' Starts at -1 while the other numeric codes start at 0, so an unassigned group code never
    ''' equals code 0.
    ''' </summary>
    Private vGroupSubjectCode As Integer = -1

#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Every setter in this class stores its value unchecked and touches no other field, so the
    ''' derived getters compute their result fresh from the stored parts on each read.
    ''' </summary>
    Public Property UnqCode() As String
        Get
            Return vUnqCode
        End Get
        Set(ByVal value As String)
            vUnqCode = value
        End Set
    End Property

    ''' <summary>
    ''' Name is a separate stored value, and the getters that join name parts neither read nor
    ''' update it.
    ''' </summary>
    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property

    Public Property SheetNo() As Integer
        Get
            Return vSheetNo
        End Get
        Set(ByVal value As Integer)
            vSheetNo = value
        End Set
    End Property

    ''' <summary>
    ''' The number is stored as given, and SexName is the only member here that interprets it.
    ''' </summary>
    Public Property sex() As Integer
        Get
            Return vSex
        End Get
        Set(ByVal value As Integer)
            vSex = value
        End Set
    End Property

    ''' <summary>
    ''' Only a value of 1 maps to 男. The starting value 0, and any other number, map to 女.
    ''' </summary>
    Public ReadOnly Property SexName() As String
        Get
            If vSex = 1 Then
                Return "男"
            End If
            Return "女"
        End Get
    End Property

    Public Property Lname() As String
        Get
            Return vLname
        End Get
        Set(ByVal value As String)
            vLname = value
        End Set
    End Property

    Public Property Fname() As String
        Get
            Return vFname
        End Get
        Set(ByVal value As String)
            vFname = value
        End Set
    End Property

    Public Property LnameKana() As String
        Get
            Return vLnameKana
        End Get
        Set(ByVal value As String)
            vLnameKana = value
        End Set
    End Property

    Public Property FnameKana() As String
        Get
            Return vFnameKana
        End Get
        Set(ByVal value As String)
            vFnameKana = value
        End Set
    End Property

    ''' <summary>
    ''' Family name comes first, with one space between. Both parts are trimmed, so two empty parts
    ''' still give a single space. A part set to Nothing makes Trim throw.
    ''' </summary>
    Public ReadOnly Property NameKana() As String
        Get
            ' Trimming happens before joining, so an empty part still leaves the separator:
            ' LnameKana "X " with an empty FnameKana gives "X " with a trailing space, not "X".
            Return LnameKana.Trim() & " " & FnameKana.Trim()
        End Get
    End Property

    Public Property LnameAlpha() As String
        Get
            Return vLnameAlpha
        End Get
        Set(ByVal value As String)
            vLnameAlpha = value
        End Set
    End Property

    Public Property FnameAlpha() As String
        Get
            Return vFnameAlpha
        End Get
        Set(ByVal value As String)
            vFnameAlpha = value
        End Set
    End Property

    ''' <summary>
    ''' Given name comes first, the reverse of NameKana. For example, FnameAlpha "A " and LnameAlpha
    ''' " B" give "A B".
    ''' </summary>
    Public ReadOnly Property NameAlpha() As String
        Get
            ' The same rule holds as in NameKana, in the other order: an empty FnameAlpha with
            ' LnameAlpha "B" gives " B" with a leading space.
            Return FnameAlpha.Trim() & " " & LnameAlpha.Trim()
        End Get
    End Property


    Public Property NamePrint() As String
        Get
            Return vNamePrint
        End Get
        Set(ByVal value As String)
            vNamePrint = value
        End Set
    End Property

    Public Property Zip1() As String
        Get
            Return vZip1
        End Get
        Set(ByVal value As String)
            vZip1 = value
        End Set
    End Property

    Public Property Zip2() As String
        Get
            Return vZip2
        End Get
        Set(ByVal value As String)
            vZip2 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns empty only when both halves are blank after trimming. Otherwise the hyphen is always
    ''' added: "123" and "4567" give "123-4567", and "123" with a blank second half gives "123-".
    ''' </summary>
    Public ReadOnly Property Zip() As String
        Get
            ' Zip1 or Zip2 set to Nothing makes Trim throw here.
            If Zip1.Trim() = String.Empty AndAlso Zip2.Trim() = String.Empty Then
                ' Both halves are trimmed for this test, so "  " and "" both count as blank and no
                ' lone hyphen is returned.
                Return String.Empty
            End If
            ' With only the second half set, "" and "4567" give "-4567", and spaces around either
            ' half are dropped before joining.
            Return Zip1.Trim() & "-" & Zip2.Trim()
        End Get
    End Property

    Public Property Address() As String
        Get
            Return vAddress
        End Get
        Set(ByVal value As String)
            vAddress = value
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return vTel
        End Get
        Set(ByVal value As String)
            vTel = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the field as stored, which may still be the type's default if no caller
    ''' has assigned it.
    ''' </summary>
    Public Property SchoolLevel() As schoolLevelItem
        Get
            Return vSchoolLevel
        End Get
        Set(ByVal value As schoolLevelItem)
            vSchoolLevel = value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            Return vClassName
        End Get
        Set(ByVal value As String)
            vClassName = value
        End Set
    End Property

    ''' <summary>
    ''' SeqNo is kept as a string, and this class never parses or compares it.
    ''' </summary>
    Public Property SeqNo() As String
        Get
            Return vSeqNo
        End Get
        Set(ByVal value As String)
            vSeqNo = value
        End Set
    End Property

    Public Property Div() As Integer
        Get
            Return vDiv
        End Get
        Set(ByVal value As Integer)
            vDiv = value
        End Set
    End Property

    Public Property ParentName() As String
        Get
            Return vParentName
        End Get
        Set(ByVal value As String)
            vParentName = value
        End Set
    End Property

    Public Property Memo1() As String
        Get
            Return vMemo1
        End Get
        Set(ByVal value As String)
            vMemo1 = value
        End Set
    End Property

    Public Property Memo2() As String
        Get
            Return vMemo2
        End Get
        Set(ByVal value As String)
            vMemo2 = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing here stores the Date default, the same value the field starts with.
    ''' </summary>
    Public Property StopDate() As Date
        Get
            Return vStopDate
        End Get
        Set(ByVal value As Date)
            vStopDate = value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return vIsActive
        End Get
        Set(ByVal value As Boolean)
            vIsActive = value
        End Set
    End Property

    Public Property ProgressCode As Integer
        Get
            Return vProgressCode
        End Get
        Set(ByVal value As Integer)
            vProgressCode = value
        End Set
    End Property

    Public Property CommentPerfect() As String
        Get
            Return vCommentPerfect
        End Get
        Set(ByVal value As String)
            vCommentPerfect = value
        End Set
    End Property

    Public Property CommentPassed() As String
        Get
            Return vCommentPassed
        End Get
        Set(ByVal value As String)
            vCommentPassed = value
        End Set
    End Property

    Public Property CommentRejected() As String
        Get
            Return vCommentRejected
        End Get
        Set(ByVal value As String)
            vCommentRejected = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any Integer, including -1, so writing -1 puts the instance back into the
    ''' unassigned state the field starts in.
    ''' </summary>
    Public Property GroupSubjectCode() As Integer
        Get
            Return vGroupSubjectCode
        End Get
        Set(ByVal value As Integer)
            vGroupSubjectCode = value
        End Set
    End Property

    Public Property RoomCode As Integer
        Get
            Return vRoomCode
        End Get
        Set(ByVal value As Integer)
            vRoomCode = value
        End Set
    End Property

    Public Property RoomName As String
        Get
            Return vRoomName
        End Get
        Set(ByVal value As String)
            vRoomName = value
        End Set
    End Property

    ''' <summary>
    ''' School code and school name, like the room pair, are stored independently, with no lookup or
    ''' check between them.
    ''' </summary>
    Public Property SchoolCode As String
        Get
            Return vSchoolCode
        End Get
        Set(ByVal value As String)
            vSchoolCode = value
        End Set
    End Property

    Public Property SchoolName As String
        Get
            Return vSchoolName
        End Get
        Set(ByVal value As String)
            vSchoolName = value
        End Set
    End Property

    ''' <summary>
    ''' PersonCode and UnqCode are separate stored strings, and nothing in this class relates or
    ''' validates one against the other.
    ''' </summary>
    Public Property PersonCode As String
        Get
            Return vPersonCode
        End Get
        Set(ByVal value As String)
            vPersonCode = value
        End Set
    End Property

#End Region

End Class

End Namespace
