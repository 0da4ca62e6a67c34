Namespace subjects
    ''' <summary>
    ''' One section (単元) of a group test (一斉テスト), below a division of m_int_division. printCtrl
    ''' and historyItem print its question or answer sheet; intPeriodItem adds the lesson units.
    ''' </summary>
    Public Class intSectionItem
        Inherits intDivisionItem

        ''' <summary>PDFの種類（questionItem.QA と同じ値）</summary>
        Public Enum QA
            Question = 1
            Answer = 2
        End Enum

#Region "クラス内変数宣言"
        Protected vSectionCode As Integer = 0
        Protected vPrintFormat As questionItem.PRINT_FORMAT = questionItem.PRINT_FORMAT.Portrait
        Protected vQuestionCount As Integer = 0
#End Region

#Region "プロパティ設定"
        Public Property SectionCode As Integer
            Get
                Return vSectionCode
            End Get
            Set(value As Integer)
                vSectionCode = value
            End Set
        End Property

        Public Property PrintFormat As questionItem.PRINT_FORMAT
            Get
                Return vPrintFormat
            End Get
            Set(value As questionItem.PRINT_FORMAT)
                vPrintFormat = value
            End Set
        End Property

        Public Property QuestionCount As Integer
            Get
                Return vQuestionCount
            End Get
            Set(value As Integer)
                vQuestionCount = value
            End Set
        End Property
#End Region

#Region "PDF情報取得"
        ''' <summary>
        ''' PDFパスの取得。The sheet lies under the print data folder, named by the section's key
        ''' as the print history sorts it (subject "00", level "00", division "00", section "000")
        ''' with Q or A: subject 5, level 1, division 2, section 12 gives ...\050102012Q.pdf.
        ''' </summary>
        ''' <returns>あれば:パス　無ければ:String.Empty</returns>
        Public Function getPDFpath(ByVal pQA As QA) As String
            Dim vPath As String = String.Concat(modCommon.getBasePdfPath(conn), "\", _
                                                SubjectCode.ToString("00"), SchLvlCode.ToString("00"), DivisionCode.ToString("00"), vSectionCode.ToString("000"), _
                                                If(pQA = QA.Question, "Q", "A"), ".pdf")
            If System.IO.File.Exists(vPath) Then
                Return vPath
            End If
            Return String.Empty
        End Function

        Public Function isExistsPDF(ByVal pQA As QA) As Boolean
            Return getPDFpath(pQA) <> String.Empty
        End Function
#End Region

    End Class
End Namespace
