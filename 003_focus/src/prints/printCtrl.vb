' Builds printItem records that each describe one PDF to print, with the copy count set to 1 and
' an entry time stamp in the yyyy-MM-dd-HH-mm-ss pattern. Three shared functions cover a student's
' past question, a question chosen by category, and a group test section. Each one returns Nothing
' when there is no PDF to print, so callers must check the result. The first two find the file
' through the question's getFileInfo and store its full path in SrcFileName; the test version uses
' the section's own PDF check and path.
Namespace prints
Public Class printCtrl

    ''' <summary>
    ''' 印刷パラメータ作成（対象　生徒の過去問）
    ''' </summary>
    Public Shared Function getPrintingParameter(ByVal QA As subjects.questionItem.QA, pstInfo As students.studentItem, pSubjectInfo As subjects.subjectCtrl) As printItem
        Dim ret As printItem = Nothing
        Dim fInfo As IO.FileInfo = Nothing

        Try
            ' Only an answer sheet is checked against an empty PdfA in advance; a question request
            ' always goes on to the getFileInfo lookup below.
            If QA = subjects.questionItem.QA.Answer AndAlso pSubjectInfo.Question.PdfA = String.Empty Then
                'pdfがないデータは登録しない　行がないと印刷がない
                Return ret
            End If

            ret = New printItem(conn)
            ret.EntryDateTime = Now.ToString("yyyy-MM-dd-HH-mm-ss")
            ret.StudentInfo = pstInfo
            ret.SubjectCode = pSubjectInfo.Subject.SubjectCode
            ret.SubjectName = pSubjectInfo.Subject.Name
            ret.SectionCode = pSubjectInfo.Section.SectionCode
            ret.SectionName = pSubjectInfo.Section.Name
            ret.QuestionCode = pSubjectInfo.Question.QuestionCode
            ret.Level = pSubjectInfo.Question.Level
            ret.QuestionName = pSubjectInfo.Question.Name
            ret.PrintFormat = pSubjectInfo.Question.PrintFormat
            ret.QAcode = QA
            ret.PrintCount = 1
            ret.Qcount = pSubjectInfo.Question.Qcount
            ret.TrainingDiv = pSubjectInfo.Question.TrainingDiv

            '印刷するファイル（pdf)のパスのセット
            fInfo = pSubjectInfo.Question.getFileInfo(QA)
            ' When no file is found the result is Nothing, even though ret has already been
            ' filled.
            If fInfo Is Nothing Then
                Return Nothing
            Else
                ret.SrcFileName = fInfo.FullName
                Return ret
            End If


        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' This runs after the return value has been computed, so the path string already
            ' stored in ret is kept.
            fInfo = DestroyObject(fInfo)

        End Try
    End Function

    ''' <summary>
    ''' 印刷パラメータ作成（対象　大分類、中分類）
    ''' </summary>
    Public Shared Function getPrintingParameterByQuesion(ByVal QA As subjects.questionItem.QA, pQuesitionInfo As subjects.questionItem, Optional pStInfo As students.studentItem = Nothing) As printItem
        Dim ret As printItem = Nothing
        Dim fInfo As IO.FileInfo = Nothing

        Try
            If QA = subjects.questionItem.QA.Answer AndAlso pQuesitionInfo.PdfA = String.Empty Then
                'pdfがないデータは登録しない　行がないと印刷がない
                Return ret
            End If

            ret = New printItem(conn)
            ret.EntryDateTime = Now.ToString("yyyy-MM-dd-HH-mm-ss")
            ret.StudentInfo = pStInfo
            ret.SubjectCode = pQuesitionInfo.SubjectCode
            ret.SchLvlCode = pQuesitionInfo.SchLvlCode
            ret.DivisionCode = pQuesitionInfo.DivisionCode
            ret.SectionCode = pQuesitionInfo.SectionCode
            ret.QuestionCode = pQuesitionInfo.QuestionCode
            ret.Level = pQuesitionInfo.Level
            ret.QuestionName = pQuesitionInfo.Name
            ret.PrintFormat = pQuesitionInfo.PrintFormat
            ret.QAcode = QA
            ret.PrintCount = 1
            ret.Qcount = pQuesitionInfo.Qcount
            ret.TrainingDiv = pQuesitionInfo.TrainingDiv

            '印刷するファイル（pdf)のパスのセット
            fInfo = pQuesitionInfo.getFileInfo(QA)
            If fInfo Is Nothing Then
                Return Nothing
            Else
                ret.SrcFileName = fInfo.FullName
                Return ret
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            fInfo = DestroyObject(fInfo)

        End Try
    End Function

    ''' <summary>
    ''' 印刷パラメータ作成　（一斉テスト）
    ''' </summary>
    Public Shared Function getPrintingParameter(pConn As OleDb.OleDbConnection, pQA As subjects.intSectionItem.QA, pTestInfo As subjects.intSectionItem) As printItem
        Dim ret As printItem = Nothing
        Dim buf As subjects.intDivisionItem = Nothing

        Try

            '印刷するファイル（pdf)のパスのセット
            If pTestInfo.isExistsPDF(pQA) = False Then
                Return ret
            Else
                ret = New printItem(conn)
                ret.EntryDateTime = Now.ToString("yyyy-MM-dd-HH-mm-ss")
                ret.StudentInfo = Nothing
                ret.SubjectCode = pTestInfo.SubjectCode
                ' The subject name is read straight from the result of getSubjectData on pConn.
                ret.SubjectName = subjects.subjectItem.getSubjectData(pConn, pTestInfo.SubjectCode, False).Name
                ret.DivisionCode = pTestInfo.DivisionCode
                buf = subjects.intDivisionItem.getDivisionData(pConn, pTestInfo.SubjectCode, pTestInfo.SchLvlCode, pTestInfo.DivisionCode)
                ' If the division is not found, DivisionName and SchLvlCode are left unset and the
                ' item is still returned.
                If buf IsNot Nothing Then
                    ret.DivisionName = buf.Name
                    ret.SchLvlCode = buf.SchLvlCode
                End If
                ret.SectionCode = pTestInfo.SectionCode
                ret.SectionName = pTestInfo.Name
                ret.PrintFormat = pTestInfo.PrintFormat
                ret.QAcode = pQA
                ret.PrintCount = 1
                ret.Qcount = pTestInfo.QuestionCount
                ret.TrainingDiv = subjects.questionItem.TRAINING_DIV.Question
                ret.SrcFileName = pTestInfo.getPDFpath(pQA)
                Return ret
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
