' Prepares a question sheet for printing and hands it to a printer. A printItem carries the
' student, subject, division, section and file details of one sheet. getPrintableName has cipher
' produce a working copy of the source file, and getEmbedStInfo uses iTextSharp to stamp the
' division and section names onto every page of that PDF, writing the result to a fresh temporary
' .pdf. The shared sendData runs the whole path: it makes sure the print agent window exists and
' builds the stamped file. It then either launches a PDF reader once per copy or sends a
' comma-separated request to the agent with WM_COPYDATA. Print, date and logo settings are read
' through the OleDb connection passed in, so that connection must be open before these calls.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Threading
Imports System.IO
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace prints

    ''' <summary>
    ''' Describes one sheet to print and its print state; the properties are plain field accessors
    ''' that the caller fills before getPrintableName or sendData runs.
    ''' </summary>
    Public Class printItem

        ''' <summary>
        ''' Resolved through config.clsConfig.getFontPath; getEmbedStInfo appends ",0" to pick the
        ''' first face of this TrueType collection and embeds it with Identity-H encoding so
        ''' Japanese names can be drawn.
        ''' </summary>
        Private Const PRINT_FONT_NAME As String = "msgothic.ttc"

        ''' <summary>
        ''' Vertical step in points between characters when a name is drawn as a column on landscape
        ''' sheets; with 13, the third character sits 26 points below the first.
        ''' </summary>
        Private Const FEED_INTERVAL As Single = 13.0F
        ''' <summary>
        ''' Limits passed to ByteCutStringMain before a division or section name is drawn; landscape
        ''' gets the smaller limit because each character there takes its own line in a vertical
        ''' column.
        ''' </summary>
        Private Const MAX_SECTION_NAME_LENGTH_PORTRAIT As Integer = 40
        Private Const MAX_SECTION_NAME_LENGTH_LANDSCAPE As Integer = 20

        '印刷機能にて利用するプロパティ
        Private vStudentInfo As focus.students.studentProperties = Nothing
        ''' <summary>
        ''' These codes, with vSchLvlCode, select the division and section rows that getEmbedStInfo
        ''' looks up and stamps on each page.
        ''' </summary>
        Private vSubjectCode As Integer = 0
        Private vDivisionCode As Integer = 0
        Private vSectionCode As Integer = 0
        Private vQuestionCode As Integer = 0
        Private vQAcode As focus.subjects.questionItem.QA = focus.subjects.questionItem.QA.Question
        ''' <summary>
        ''' Name handed to cipher.OpenCipher to produce the printable file; it is also the second
        ''' half of Key.
        ''' </summary>
        Private vSrcFileName As String = String.Empty
        Private vSubjectName As String = String.Empty
        Private vDivisionName As String = String.Empty
        Private vSectionName As String = String.Empty
        ''' <summary>
        ''' Step level, exposed through Level as an Integer and used as the m_step key in
        ''' getPrintingDiv.
        ''' </summary>
        Private vLevel As modConst.STEP_LEVEL = modConst.STEP_LEVEL.Learning
        Private vQuestionName As String = String.Empty
        ''' <summary>
        ''' Number of copies; on the direct-print path sendData launches the reader this many times,
        ''' so a value below one launches nothing, and on the agent path the value is sent as is.
        ''' </summary>
        Private vPrintCount As Integer = 1
        Private vPrintStatus As PRINT_STATUS = PRINT_STATUS.Ready
        Private vEntryDateTime As String = String.Empty
        Private vPrintFormat As focus.subjects.questionItem.PRINT_FORMAT = subjects.questionItem.PRINT_FORMAT.Portrait
        ''' <summary>
        ''' The date and logo settings here and vPrintStDiv are overwritten from the database each
        ''' time getEmbedStInfo runs, so values set beforehand do not survive it.
        ''' </summary>
        Private vPrintDateDiv As PRINT_DATE_DIV = PRINT_DATE_DIV.None
        Private vPrintLogoDiv As PRINT_LOGO_DIV = PRINT_LOGO_DIV.None
        Private vPrintStDiv As PRINT_ST_DIV = PRINT_ST_DIV.None
        Private vQcount As Integer = 0
        Private vTrainingDiv As focus.subjects.questionItem.TRAINING_DIV = subjects.questionItem.TRAINING_DIV.Question
        Private vSchLvlCode As Integer = 0


#Region "COPYDATASTRUCT 構造体"
        'COPYDATASTRUCT 構造体（focus 同士の連携用)
        Structure COPYDATASTRUCT
            ''' <summary>
            ''' Field order follows the Win32 COPYDATASTRUCT read by the receiver of WM_COPYDATA: a
            ''' tag, the payload size in bytes, then the payload.
            ''' </summary>
            Public dwData As Integer
            Public cbData As Integer
            Public lpData As String
        End Structure
#End Region

#Region "Win32API"

        ''' <summary>
        ''' sendData passes Nothing as the class name, so only the window title has to match; a zero
        ''' handle means no such window exists.
        ''' </summary>
        Private Declare Auto Function FindWindow Lib _
        "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

        'SendMessage API宣言（文字列送信用)
        Declare Auto Function SendMessage Lib "user32.dll" _
         (ByVal hWnd As IntPtr, ByVal wMsg As Integer, _
         ByVal wParam As Integer, ByVal lParam As Integer) As Integer

        ''' <summary>
        ''' This overload passes the structure by reference, so the receiver gets a pointer to it as
        ''' lParam, which is the form WM_COPYDATA expects.
        ''' </summary>
        Declare Auto Function SendMessage Lib "user32.dll" _
        (ByVal hWnd As IntPtr, ByVal wMsg As Integer, _
        ByVal wParam As Integer, ByRef lParam As COPYDATASTRUCT _
        ) As Integer

#End Region

#Region "Winodws Message"

        ''' <summary>
        ''' Standard Win32 message number for passing a block of data to a window in another
        ''' process.
        ''' </summary>
        Public Const WM_COPYDATA As Integer = &H4A
        Public Const WM_USER As Integer = &H400

#End Region

#Region "Enum"
        ''' <summary>
        ''' Lifecycle of a queued item; this file only starts it at Ready and exposes it through
        ''' PrintStatus.
        ''' </summary>
        Public Enum PRINT_STATUS
            Ready = 0
            Printing = 1
            Finished = 2
            FileNotExistError = 3
            OtherError = 4
        End Enum
        ''' <summary>
        ''' Passed to getPrintableName, getEmbedStInfo and sendData to choose between the preview
        ''' and print PDF output settings.
        ''' </summary>
        Public Enum PRINTING_MODE
            Print = 0
            Preview = 1
        End Enum
        Public Enum PRINT_DATE_DIV
            None = 0
            Print = 1
        End Enum
        Public Enum PRINT_ST_DIV
            None = 0
            Print = 1
        End Enum
        Public Enum PRINT_LOGO_DIV
            None = 0
            Logo = 1
            SchoolName = 2
        End Enum
        ''' <summary>
        ''' Values read from m_step.print_div by getPrintingDiv, so the numbers must match what that
        ''' column stores.
        ''' </summary>
        Public Enum PRINT_LEVEL_DIV
            Both = 0
            Question = 1
            Answer = 2
        End Enum
#End Region
        Public Property StudentInfo() As focus.students.studentProperties
            Get
                Return Me.vStudentInfo
            End Get
            Set(ByVal value As focus.students.studentProperties)
                Me.vStudentInfo = value
            End Set
        End Property

        Public Property SubjectCode() As Integer
            Get
                Return Me.vSubjectCode
            End Get
            Set(ByVal value As Integer)
                Me.vSubjectCode = value
            End Set
        End Property

        Public Property DivisionCode() As Integer
            Get
                Return Me.vDivisionCode
            End Get
            Set(ByVal value As Integer)
                Me.vDivisionCode = value
            End Set
        End Property

        Public Property SectionCode() As Integer
            Get
                Return Me.vSectionCode
            End Get
            Set(ByVal value As Integer)
                Me.vSectionCode = value
            End Set
        End Property

        Public Property QuestionCode() As Integer
            Get
                Return Me.vQuestionCode
            End Get
            Set(ByVal value As Integer)
                Me.vQuestionCode = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the enum as an Integer; the setter casts without a range check, so any integer
        ''' is stored unchanged.
        ''' </summary>
        Public Property Level() As Integer
            Get
                Return CInt(Me.vLevel)
            End Get
            Set(ByVal value As Integer)
                Me.vLevel = CType(value, modConst.STEP_LEVEL)
            End Set
        End Property

        Public Property QAcode() As focus.subjects.questionItem.QA
            Get
                Return Me.vQAcode
            End Get
            Set(ByVal value As focus.subjects.questionItem.QA)
                Me.vQAcode = value
            End Set
        End Property

        Public Property SrcFileName() As String
            Get
                Return Me.vSrcFileName
            End Get
            Set(ByVal value As String)
                Me.vSrcFileName = value
            End Set
        End Property

        Public Property SubjectName() As String
            Get
                Return Me.vSubjectName
            End Get
            Set(ByVal value As String)
                Me.vSubjectName = value
            End Set
        End Property

        Public Property DivisionName() As String
            Get
                Return Me.vDivisionName
            End Get
            Set(ByVal value As String)
                Me.vDivisionName = value
            End Set
        End Property

        Public Property SectionName() As String
            Get
                Return Me.vSectionName
            End Get
            Set(ByVal value As String)
                Me.vSectionName = value
            End Set
        End Property

        Public Property QuestionName() As String
            Get
                Return Me.vQuestionName
            End Get
            Set(ByVal value As String)
                Me.vQuestionName = value
            End Set
        End Property

        Public Property PrintCount() As Integer
            Get
                Return Me.vPrintCount
            End Get
            Set(ByVal value As Integer)
                Me.vPrintCount = value
            End Set
        End Property

        Public Property PrintStatus() As PRINT_STATUS
            Get
                Return Me.vPrintStatus
            End Get
            Set(ByVal value As PRINT_STATUS)
                Me.vPrintStatus = value
            End Set
        End Property

        Public Property EntryDateTime() As String
            Get
                Return Me.vEntryDateTime
            End Get
            Set(ByVal value As String)
                Me.vEntryDateTime = value
            End Set
        End Property

        Public Property PrintFormat() As focus.subjects.questionItem.PRINT_FORMAT
            Get
                Return Me.vPrintFormat
            End Get
            Set(ByVal value As focus.subjects.questionItem.PRINT_FORMAT)
                Me.vPrintFormat = value
            End Set
        End Property

        Public Property PrintDateDiv() As PRINT_DATE_DIV
            Get
                Return Me.vPrintDateDiv
            End Get
            Set(ByVal value As PRINT_DATE_DIV)
                Me.vPrintDateDiv = value
            End Set
        End Property

        Public Property PrintLogoDiv() As PRINT_LOGO_DIV
            Get
                Return Me.vPrintLogoDiv
            End Get
            Set(ByVal value As PRINT_LOGO_DIV)
                Me.vPrintLogoDiv = value
            End Set
        End Property

        Public Property Qcount() As Integer
            Get
                Return Me.vQcount
            End Get
            Set(ByVal value As Integer)
                Me.vQcount = value
            End Set
        End Property
        ''' <summary>
        ''' Joins the student's unique code and the source file name with a hyphen, e.g. code S01
        ''' and file q1.pdf give "S01-q1.pdf"; with no student the result starts with the hyphen, as
        ''' in "-q1.pdf".
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Dim mySB As System.Text.StringBuilder = Nothing


                Try
                    mySB = New Text.StringBuilder
                    If Me.vStudentInfo IsNot Nothing Then
                        mySB.Append(Me.vStudentInfo.UnqCode)

                    End If
                    mySB.Append("-")
                    mySB.Append(Me.vSrcFileName)
                    Return mySB.ToString()
                Catch ex As et7Exception
                    Throw ex
                Catch ex As Exception
                    Throw ex
                End Try
            End Get
        End Property

        Public Property TrainingDiv() As focus.subjects.questionItem.TRAINING_DIV
            Get
                Return Me.vTrainingDiv
            End Get
            Set(ByVal value As focus.subjects.questionItem.TRAINING_DIV)
                Me.vTrainingDiv = value
            End Set
        End Property

        Public Property SchLvlCode() As Integer
            Get
                Return Me.vSchLvlCode
            End Get
            Set(ByVal value As Integer)
                Me.vSchLvlCode = value
            End Set
        End Property


        ''' <summary>
        ''' Starts with an empty studentProperties so Key and getEmbedStInfo have a student object
        ''' to read until the caller assigns StudentInfo.
        ''' </summary>
        Public Sub New(ByVal pConn As OleDb.OleDbConnection)
            Me.vStudentInfo = New students.studentProperties
        End Sub

        ''' <summary>
        ''' Reads print_div for the current Level from m_step, with Both given to
        ''' getDataFromDataReader as the default value; a missing row raises error 53 rather than
        ''' returning Both.
        ''' </summary>
        Public Function getPrintingDiv(ByVal pConn As OleDb.OleDbConnection) As PRINT_LEVEL_DIV
            Dim myCmd As OleDb.OleDbCommand = Nothing
            Dim myRdr As OleDb.OleDbDataReader = Nothing

            Try
                myCmd = pConn.CreateCommand
                myCmd.CommandText = "SELECT print_div FROM m_step WHERE step = @p_step"
                ' Level is bound as a command parameter instead of being concatenated into the SQL
                ' text.
                myCmd = setDbParameter(myCmd, "p_step", Me.Level)

                myRdr = myCmd.ExecuteReader()
                If myRdr.Read Then
                    Return CType(getDataFromDataReader(myRdr, "print_div", True, PRINT_LEVEL_DIV.Both), PRINT_LEVEL_DIV)
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 53, False,
                        "難易情報から印刷設定の取得を行いましたが、データが存在しません。[" & Me.Level.ToString & "]",
                       MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                End If
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                ' The reader and command are released here on every path, including the Return
                ' inside the Try.
                DestroyDB(myRdr, myCmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' Reads print_date_div from the first row of m_config; no row, or any failure that is not
        ''' an et7Exception, becomes error 280, while an et7Exception passes through unchanged.
        ''' </summary>
        Public Shared Function getPrintDate(ByVal pConn As OleDb.OleDbConnection) As PRINT_DATE_DIV
            Dim myCmd As OleDb.OleDbCommand = Nothing
            Dim myRdr As OleDb.OleDbDataReader = Nothing

            Try
                myCmd = pConn.CreateCommand
                myCmd.CommandText = "SELECT print_date_div FROM m_config "

                myRdr = myCmd.ExecuteReader()
                If myRdr.Read Then
                    Return CType(getDataFromDataReader(myRdr, "print_date_div", False, 0), printItem.PRINT_DATE_DIV)
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 280, False,
                            "環境設定情報からのデータ取得時にエラーが発生しました。",
                           MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                End If
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 280, False,
                        "環境設定情報からのデータ取得時にエラーが発生しました。" & ex.Message,
                           MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            Finally
                DestroyDB(myRdr, myCmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as getPrintDate, for print_logo_div, with failures reported as error 282.
        ''' </summary>
        Public Shared Function getPrintLogo(ByVal pConn As OleDb.OleDbConnection) As PRINT_LOGO_DIV
            Dim myCmd As OleDb.OleDbCommand = Nothing
            Dim myRdr As OleDb.OleDbDataReader = Nothing

            Try
                myCmd = pConn.CreateCommand
                myCmd.CommandText = "SELECT print_logo_div FROM m_config "

                myRdr = myCmd.ExecuteReader()
                If myRdr.Read Then
                    Return CType(getDataFromDataReader(myRdr, "print_logo_div", False, 0), printItem.PRINT_LOGO_DIV)
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 282, False,
                            "環境設定情報からのデータ取得時にエラーが発生しました。",
                           MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                End If
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 282, False,
                        "環境設定情報からのデータ取得時にエラーが発生しました。" & ex.Message,
                           MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            Finally
                DestroyDB(myRdr, myCmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Sets cipher's destination to focus\tmp on the Windows drive and returns the name
        ''' OpenCipher gives for vSrcFileName. Without a connection that name is returned as is,
        ''' even when empty. With a connection, an empty name raises error 307; otherwise the file
        ''' is stamped by getEmbedStInfo and the stamped copy's path is returned instead.
        ''' </summary>
        Public Function getPrintableName(Optional ByVal pConn As OleDb.OleDbConnection = Nothing,
                                         Optional ByVal pMode As PRINTING_MODE = PRINTING_MODE.Preview) As String
            Dim myCipher As cipher = Nothing
            Dim myPrintableName As String = String.Empty

            Try
                If myCipher Is Nothing Then myCipher = New cipher

                myCipher.DstFolder = getWindowsDrive() & "\focus\tmp"
                myPrintableName = myCipher.OpenCipher(Me.vSrcFileName)

                If pConn Is Nothing Then
                    '名称を返すのみ
                    Return myPrintableName
                Else
                    If myPrintableName = String.Empty Then
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 307, False,
                            "印刷用ファイルを作成することができませんでした。",
                            MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                    End If
                    ' Retry is enabled, so getEmbedStInfo may run twice for a single call.
                    Return getEmbedStInfo(pConn, myPrintableName, pMode, vPrintFormat, True)
                End If

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                If myCipher IsNot Nothing Then myCipher = Nothing

            End Try

        End Function

        ''' <summary>
        ''' Stamps the division and section names onto every page of the PDF at path and writes the
        ''' result to a new temporary file. It then deletes the file at path and returns the
        ''' temporary name with .pdf appended. On a failure that is not an et7Exception it clears
        ''' temporary files and calls itself once more with pIsContinueOnError False, so a second
        ''' failure ends in error 29.
        ''' </summary>
        Private Function getEmbedStInfo(ByVal pConn As OleDb.OleDbConnection,
                                        ByVal path As String,
                                        ByVal pMode As PRINTING_MODE,
                                        ByVal pFormat As focus.subjects.questionItem.PRINT_FORMAT,
                                        Optional ByVal pIsContinueOnError As Boolean = True) As String
            Dim myReader As PdfReader = Nothing
            Dim myFS As FileStream = Nothing
            Dim myStamper As PdfStamper = Nothing
            Dim myBasefont As BaseFont = Nothing
            Dim myUnder As PdfContentByte = Nothing
            Dim myL2Under As PdfContentByte = Nothing
            Dim myOver As PdfContentByte = Nothing
            Dim myTempFile As FileInfo = Nothing
            Dim myImgPath As String = String.Empty
            Dim myLoc As printLocation = Nothing
            Dim myImg As Image = Nothing
            Dim myOrgFile As FileInfo = Nothing
            Dim myOrgFileLen As Long = 0
            Dim myPageNo As Integer = 0
            Dim myDivision As String = String.Empty
            Dim myDivisionItem As subjects.divisionItem
            Dim myIsTempFileExist As Boolean = False
            Dim myD As Integer = 0
            Dim myPdfOutputMode As config.clsConfig.PDF_OUTPUT_MODE = config.clsConfig.PDF_OUTPUT_MODE.Print
            Dim myProgramName As String = String.Empty
            Dim mySectionItem As subjects.sectionItem = Nothing

            Try
                ' The date, logo and student-print settings are refreshed from the database before
                ' any stamping starts.
                Me.vPrintDateDiv = getPrintDate(pConn)
                Me.vPrintLogoDiv = getPrintLogo(pConn)
                If config.clsConfig.getIsPrintSt(pConn) = True Then
                    Me.vPrintStDiv = PRINT_ST_DIV.Print
                Else
                    Me.vPrintStDiv = PRINT_ST_DIV.None
                End If

                ' The source file is remembered so it can be deleted once the stamped copy has
                ' been written.
                myOrgFile = New FileInfo(path)

                If Me.vStudentInfo IsNot Nothing Then
                    myOrgFileLen = Me.vStudentInfo.SheetNo
                End If


                ' A logo image is loaded only when a logo path is configured.
                myImgPath = config.AppearItem.getLogoPath(pConn, True)
                If Not myImgPath = String.Empty Then
                    myImg = Image.GetInstance(myImgPath)
                End If

                If myLoc IsNot Nothing Then myLoc = Nothing
                myLoc = New printLocation
                ' Matches the PDF output setting to the mode, so getUsingProgram is asked about
                ' the program configured for this mode.
                If pMode = PRINTING_MODE.Preview Then
                    myPdfOutputMode = config.clsConfig.PDF_OUTPUT_MODE.Preview
                Else
                    myPdfOutputMode = config.clsConfig.PDF_OUTPUT_MODE.Print
                End If

                '利用しているプログラムにより、出力位置について差異があり
                If getUsingProgram(myPdfOutputMode, conn) = modConst.USING_PROGRAMS.Standard Then
                    myLoc.TxtY = 1
                    myLoc.ImgY = 1
                Else
                    myLoc.TxtY = 15
                    myLoc.ImgY = 15
                End If

                ' GetTempFileName creates an empty file under a unique name. The loop deletes that
                ' file, and any leftover file with the same name plus .pdf, so the FileStream
                ' below can use CreateNew. If the delete fails, the name is dropped and a new one
                ' is drawn.
                Do While myIsTempFileExist = False
                    '仮作成メッセージを避けるため。
                    myTempFile = New FileInfo(IO.Path.GetTempFileName)

                    If System.IO.File.Exists(myTempFile.FullName & ".pdf") Then
                        Try
                            System.IO.File.Delete(myTempFile.FullName & ".pdf")
                        Catch ex As Exception
                            'なにもしない
                        End Try
                    End If

                    If myTempFile.Exists = True Then
                        Try
                            myTempFile.Delete()
                            myIsTempFileExist = True

                        Catch ex As Exception

                            myTempFile = DestroyObject(myTempFile)
                        End Try
                    End If

                Loop

                ' CreateNew fails instead of overwriting if a file with this name has reappeared
                ' since the loop.
                myFS = New FileStream(myTempFile.FullName, FileMode.CreateNew)

                'Reader,Stamper設定
                myReader = New iTextSharp.text.pdf.PdfReader(path)

                ' The stamper writes the modified document into the temporary file stream; the
                ' output is complete only after the stamper is closed.
                myStamper = New PdfStamper(myReader, myFS)

                myBasefont = BaseFont.CreateFont(config.clsConfig.getFontPath(PRINT_FONT_NAME) & ",0", "Identity-H", True)

                ' Positions are rebuilt from scratch here, so the Y values chosen from
                ' getUsingProgram above do not carry over.
                If myLoc IsNot Nothing Then myLoc = Nothing
                myLoc = New printLocation

                ' Portrait trace: the division name is drawn at x 165 and y 798 from the page's
                ' left and bottom edges; for a page taller than 850 points both values grow by 17,
                ' giving 182 and 815, and the section name sits 20 points lower.
                If pFormat = focus.subjects.questionItem.PRINT_FORMAT.Portrait Then
                    myLoc.TxtX = 345
                    myLoc.ImgX = 400
                    If getUsingProgram(config.clsConfig.PDF_OUTPUT_MODE.Preview, Nothing) = modConst.USING_PROGRAMS.Standard Then
                        myLoc.TxtY = 768
                        myLoc.ImgY = 600
                    Else
                        myLoc.TxtY = 768
                        myLoc.ImgY = 600
                    End If

                    'A4縦
                    If myReader.GetPageSize(1).Height > 850 Then
                        myLoc.TxtY += 17
                        myLoc.TxtX += 17

                    End If

                Else
                    ' Landscape trace: the division name column starts at x 797 (770 + 27) and y
                    ' 330 (243 + 87) from the page's left and bottom edges.
                    myLoc.TxtX = 770
                    myLoc.ImgX = 400
                    If getUsingProgram(config.clsConfig.PDF_OUTPUT_MODE.Preview, Nothing) = modConst.USING_PROGRAMS.Standard Then
                        myLoc.TxtY = 243
                        myLoc.ImgY = 600
                    Else
                        myLoc.TxtY = 243
                        myLoc.ImgY = 600
                    End If
                End If

                ' Either lookup may return Nothing, and that name is then left off every page.
                myDivisionItem = subjects.divisionItem.getDivisionData(pConn, Me.vSubjectCode, Me.vSchLvlCode, Me.vDivisionCode)
                mySectionItem = subjects.sectionItem.getSectionData(pConn, Me.vSubjectCode, Me.vSchLvlCode, Me.vDivisionCode, Me.vSectionCode)

                ' iTextSharp numbers pages from 1; the text goes into the under-content layer,
                ' which is drawn beneath the page's existing content.
                For myPageNo = 1 To myReader.NumberOfPages
                    myUnder = myStamper.GetUnderContent(myPageNo)

                    myUnder.BeginText()

                    ' The division name is set in 14 point and the section name in 12.
                    myUnder.SetFontAndSize(myBasefont, 14)

                    '分類
                    If pFormat = focus.subjects.questionItem.PRINT_FORMAT.Portrait Then
                        If Not myDivisionItem Is Nothing Then
                            ' Adding each page's own Left and Bottom keeps the position relative
                            ' to that page's box even when the box does not start at the origin.
                            myUnder.SetTextMatrix(myLoc.TxtX + myReader.GetPageSize(myPageNo).Left - 180,
                                                  myLoc.TxtY + myReader.GetPageSize(myPageNo).Bottom + 30)
                            myUnder.ShowText(modCommon.ByteCutStringMain(myDivisionItem.Name, MAX_SECTION_NAME_LENGTH_PORTRAIT))
                        End If

                        myUnder.SetFontAndSize(myBasefont, 12)

                        '分野, 単元 (Portrait)
                        If Not mySectionItem Is Nothing Then
                            myUnder.SetTextMatrix(myLoc.TxtX + myReader.GetPageSize(myPageNo).Left - 180,
                                                  myLoc.TxtY + myReader.GetPageSize(myPageNo).Bottom + 10)
                            myUnder.ShowText(modCommon.ByteCutStringMain(mySectionItem.Name, MAX_SECTION_NAME_LENGTH_PORTRAIT))
                        End If


                        myUnder.SetFontAndSize(myBasefont, 11)
                    Else
                        If Not myDivisionItem Is Nothing Then
                            ' Landscape names are drawn one character per line, FEED_INTERVAL
                            ' apart, so a three-character division name occupies y 330, 317 and
                            ' 304 above the bottom edge.
                            setTextForLandScape(myLoc.TxtX + myReader.GetPageSize(myPageNo).Left + 27,
                                                  myLoc.TxtY + myReader.GetPageSize(myPageNo).Bottom + 87,
                                                  FEED_INTERVAL,
                                                  modCommon.ByteCutStringMain(myDivisionItem.Name, MAX_SECTION_NAME_LENGTH_LANDSCAPE),
                                                  myUnder)
                        End If

                        myUnder.SetFontAndSize(myBasefont, 12)

                        '分野, 単元 (Landscape)
                        If Not mySectionItem Is Nothing Then
                            ' Section name runs down the column 20 points left of the division
                            ' name, at x = 777.
                            setTextForLandScape(myLoc.TxtX + myReader.GetPageSize(myPageNo).Left + 27 - 20,
                                                  myLoc.TxtY + myReader.GetPageSize(myPageNo).Bottom + 87,
                                                  FEED_INTERVAL,
                                                  modCommon.ByteCutStringMain(mySectionItem.Name, MAX_SECTION_NAME_LENGTH_LANDSCAPE),
                                                  myUnder)
                        End If

                        myUnder.SetFontAndSize(myBasefont, 11)
                    End If

                    ' Each page's text block is closed before the next page's content layer is
                    ' requested, because iTextSharp expects every BeginText to be matched by an
                    ' EndText.
                    If myUnder IsNot Nothing Then
                        myUnder.EndText()
                        myUnder = Nothing
                    End If

                Next
                ' Closing the stamper finishes writing the stamped PDF into the temporary file.
                myStamper.Close()

                'テンポラリファイルへの情報埋め込み完了
                'オリジナルを削除し、移動を実施する。
                If myOrgFile.Exists Then myOrgFile.Delete()
                Try
                    If System.IO.File.Exists(myTempFile.FullName & ".pdf") Then
                        System.IO.File.Delete(myTempFile.FullName & ".pdf")
                    End If
                Catch ex As Exception
                End Try

                ' The stamped output sits in the temporary file that has no extension; the .pdf
                ' copy made here is the path this method returns and the readers open.
                myTempFile.CopyTo(myTempFile.FullName & ".pdf", True)

                '展開したファイルは逐次削除
                tmpFiles.Add(myTempFile.FullName)

                ' When IsDebug is set, the user may keep a copy of the stamped file on the
                ' desktop, stored under the temporary file's name.
                If IsDebug Then
                    If MessageBox.Show("debug>>印刷用テンポラリファイルをデスクトップに保存しますか？", getAplTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        myTempFile.CopyTo(Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & "\" & myTempFile.Name, True)
                    End If
                End If


                Return myTempFile.FullName & ".pdf"
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                '生徒名を表示できればなんとかする方向で
                If pIsContinueOnError Then
                    ' This is the single retry: temporary files are cleared and the whole stamping
                    ' runs again with retries off.
                    Try
                        deleteTemporaryFiles(False)
                        Return getEmbedStInfo(pConn, path, pMode, pFormat, False)
                    Catch ex2 As et7Exception
                        Throw ex2
                    Catch ex2 As Exception
                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 29, False,
                            "データファイルへの生徒情報埋め込みに失敗しました。",
                            MessageBoxIcon.Warning, MessageBoxButtons.OK, ex)
                    End Try
                Else
                    ' With retries off, the original failure is attached as the inner exception of
                    ' error 29.
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 29, False,
                        "データファイルへの生徒情報埋め込みに失敗しました。",
                        MessageBoxIcon.Warning, MessageBoxButtons.OK, ex)
                End If
            Finally
                ' Cleanup runs on every path; errors from closing the reader and the stream are
                ' swallowed so they cannot replace the result or the original exception.
                myTempFile = DestroyObject(myTempFile)
                myOrgFile = DestroyObject(myOrgFile)
                myUnder = DestroyObject(myUnder)
                myL2Under = DestroyObject(myL2Under)
                myOver = DestroyObject(myOver)

                If myStamper IsNot Nothing Then
                    myStamper.Close()
                    myStamper = DestroyObject(myStamper)
                End If

                If myReader IsNot Nothing Then
                    Try
                        myReader.Close()
                    Catch ex As Exception
                    End Try
                    myReader = DestroyObject(myReader)
                End If

                If myFS IsNot Nothing Then
                    Try
                        myFS.Close()
                    Catch ex As Exception
                    End Try
                    myFS = DestroyObject(myFS)
                End If

            End Try

        End Function


        ''' <summary>
        ''' Draws pText as a vertical column: character i is placed at (pX, pY - i * pFeedInterval),
        ''' so with 13 the third character sits 26 points lower. The caller must already have called
        ''' BeginText and set the font, and an empty string draws nothing.
        ''' </summary>
        Private Sub setTextForLandScape(ByVal pX As Single,
                                        ByVal pY As Single,
                                        ByVal pFeedInterval As Single,
                                        ByVal pText As String,
                                        ByVal pUnder As PdfContentByte)
            Dim myIdx As Integer = 0

            Try
                For myIdx = 0 To pText.Length - 1
                    pUnder.SetTextMatrix(pX, pY - (myIdx * pFeedInterval))
                    pUnder.ShowText(pText(myIdx).ToString)
                Next

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Sends one item to a printer. If the print agent window is missing, it starts e7w.exe
        ''' with the configured print program number and looks again after two seconds. It then
        ''' builds the stamped PDF. ReaderDirect and Foxit print by launching that program once per
        ''' copy, and any other program gets a single WM_COPYDATA request to the agent. A Nothing
        ''' item returns at once, and failures that are not et7Exception become error 300.
        ''' </summary>
        Public Shared Sub sendData(ByVal pOutputMode As PRINTING_MODE,
                                   ByVal pItem As printItem,
                                   ByVal pConn As OleDb.OleDbConnection,
                                   ByVal pMode As PRINTING_MODE,
                                   ByVal pTitle As String,
                                   ByVal pIsPrintAfterWait As Boolean)
            Dim myResult As Integer = 0
            Dim myHWnd As Integer = 0
            Dim mySB As System.Text.StringBuilder = Nothing
            Dim myTempFile As String = String.Empty

            Dim myUsingPrograms As modConst.USING_PROGRAMS = modConst.USING_PROGRAMS.Standard
            Dim myLoopCnt As Integer = 0
            Dim myPrintDoc As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
            Dim myPdfOutputMode As config.clsConfig.PDF_OUTPUT_MODE = config.clsConfig.PDF_OUTPUT_MODE.Preview
            Dim myPrintProgramDiv As config.clsConfig.PRINT_PROGRAM_DIV
            'local variable の宣言
            Dim myByteData As Byte()
            Dim myByteLen As Integer
            Dim MyCOPYDATASTRUCT As COPYDATASTRUCT

            Try
                If pItem Is Nothing Then
                    Exit Sub
                End If

                '印刷物を出力する際のPDF出力設定を合わせる
                If pMode = printItem.PRINTING_MODE.Preview Then
                    myPdfOutputMode = config.clsConfig.PDF_OUTPUT_MODE.Preview
                Else
                    myPdfOutputMode = config.clsConfig.PDF_OUTPUT_MODE.Print
                End If

                ' The agent is found only by its exact window title.
                myHWnd = CInt(FindWindow(vbNullString, "focus 印刷エージェント"))

                If myHWnd = 0 Then
                    '印刷エージェントが起動していない
                    myPrintProgramDiv = config.clsConfig.PRINT_PROGRAM_DIV.Auto
                    '起動プログラムの決定
                    myPrintProgramDiv = config.clsConfig.getPrintProgramDiv(conn, myPdfOutputMode)
                    ' The configured print program number is passed to the agent as its
                    ' command-line argument.
                    StartProcess(Application.StartupPath & "\e7w\e7w.exe", CInt(myPrintProgramDiv).ToString, True, False)
                    ' The wait is a fixed two seconds; if the agent takes longer to show its
                    ' window, the second lookup fails with error 299.
                    Threading.Thread.Sleep(2000)
                    '起動を待ってよし

                    myHWnd = CInt(FindWindow(vbNullString, "focus 印刷エージェント"))
                    If myHWnd = 0 Then
                        'それでも起動していない
                        'エラー
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 299, False, "focus 印刷エージェントの起動が確認できませんでした。",
                            MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                    End If
                End If

                myUsingPrograms = getUsingProgram(myPdfOutputMode, conn)

                ' The file is stamped before the branch, so both routes print the same stamped
                ' copy.
                myTempFile = pItem.getPrintableName(pConn, pMode)
                If myUsingPrograms = modConst.USING_PROGRAMS.ReaderDirect OrElse myUsingPrograms = modConst.USING_PROGRAMS.Foxit Then
                    '印刷を組み込んで行う

                    For myLoopCnt = 0 To pItem.PrintCount - 1
                        If myUsingPrograms = modConst.USING_PROGRAMS.ReaderDirect Then
                            ' Acrobat Reader's /t switch prints the file to the named printer,
                            ' which here is the default printer reported by a new PrintDocument.
                            StartProcess(modPublic.AcroRd32Path,
                                         "/n /s /h /t " & Chr(34) & myTempFile & Chr(34) & " " & Chr(34) & myPrintDoc.PrinterSettings.PrinterName & Chr(34),
                                                False, False)

                            'プロセスを監視する
                            readerWatch = utils.readerWatcher.getReaderWatcher(readerWatch)
                        Else
                            StartProcess(FoxItPath,
                                         "/p " & Chr(34) & myTempFile & Chr(34), False, False)
                        End If

                        ' watchPrintJob runs after each launch, before the next copy is started.
                        watchPrintJob(myTempFile, 0)
                    Next

                    ' On this path the agent is never messaged.
                    Exit Sub

                Else

                    If myUsingPrograms = modConst.USING_PROGRAMS.Standard Then
                        '標準Acrobatは初期動作に時間がかかる
                        'あらかじめセットしておく
                        Try
                            If modCommon.getUsingProgram(myPdfOutputMode, modPublic.conn) = modConst.USING_PROGRAMS.Standard Then
                                '処理設定がStandardの時は、プリフォームを行う
                                modPublic.AcrobatStandardObject = getAcrobatWorker(modPublic.AcrobatStandardObject, "AcroExch.App", True)
                            End If

                        Catch ex As et7Exception
                            Throw ex
                        Catch ex As Exception
                            Throw ex
                        End Try

                    End If

                    ' The request holds the program number, the stamped file, the copy count and
                    ' the title, joined by commas in that order, e.g. "1,x.pdf,3,Sheet".
                    mySB = New System.Text.StringBuilder
                    mySB.Append(CInt(config.clsConfig.getPrintProgramDiv(pConn, myPdfOutputMode)).ToString)
                    mySB.Append(",")
                    mySB.Append(myTempFile)      '取得したテンポラリファイル名を格納
                    mySB.Append(",")
                    mySB.Append(pItem.PrintCount.ToString)
                    mySB.Append(",")
                    mySB.Append(pTitle)
                    oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "printing->" & myTempFile)
                    '通信実施
                    '転送データをバイト型配列に格納し、そのデータ長を取得します。

                    myByteData = System.Text.Encoding.Default.GetBytes(mySB.ToString)
                    ' The length is counted in bytes of Encoding.Default rather than in
                    ' characters, so multibyte characters count by their encoded size.
                    myByteLen = myByteData.Length
                    'COPYDATASTRUCT構造体を設定します。　
                    MyCOPYDATASTRUCT.dwData = 0                      '送信データ（非ユニコード文字列) 用に 0 を指定します。
                    MyCOPYDATASTRUCT.lpData = CStr(mySB.ToString)    '転送したい文字列データを格納します。
                    MyCOPYDATASTRUCT.cbData = myByteLen + 1          'バイト型配列のデータ長に 1 を加えてから設定します。

                    ' SendMessage returns only after the agent's window has processed the message,
                    ' so the structure and its string stay valid for the whole call.
                    myResult = SendMessage(myHWnd, WM_COPYDATA, 0, MyCOPYDATASTRUCT)

                End If

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                ' The original failure is kept as the inner exception of error 300.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 300, False, "focus 印刷エージェントとの通信時にエラーが発生しました。",
                            MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            End Try

        End Sub


    End Class

    ''' <summary>
    ''' Holds text and image coordinates in PDF points for getEmbedStInfo; every value starts at
    ''' zero until the caller sets it.
    ''' </summary>
    Public Class printLocation
        Private vTxtX As Integer = 0
        Private vTxtY As Integer = 0
        Private vImgX As Integer = 0
        Private vImgY As Integer = 0
        Public Sub New()

        End Sub
        Public Property TxtX() As Integer
            Get
                Return Me.vTxtX
            End Get
            Set(ByVal value As Integer)
                vTxtX = value
            End Set
        End Property

        Public Property TxtY() As Integer
            Get
                Return Me.vTxtY
            End Get
            Set(ByVal value As Integer)
                vTxtY = value
            End Set
        End Property

        Public Property ImgX() As Integer
            Get
                Return Me.vImgX
            End Get
            Set(ByVal value As Integer)
                vImgX = value
            End Set
        End Property

        Public Property ImgY() As Integer
            Get
                Return Me.vImgY
            End Get
            Set(ByVal value As Integer)
                vImgY = value
            End Set
        End Property
    End Class
End Namespace
