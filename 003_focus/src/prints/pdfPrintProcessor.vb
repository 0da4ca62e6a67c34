' Merges the PDF files listed in Items into one temporary PDF with iTextSharp, then either prints
' it or opens it in a viewer. Print and Preview both check that Items holds at least one path,
' call getConcatPDFname to build the merged file, and record its name in tmpFiles. For printing,
' sendData makes sure the print agent window exists, then either hands the file straight to a
' reader program or sends the agent a comma-separated request through WM_COPYDATA. Preview instead
' runs one of three viewer executables, chosen by the configured program, and waits for it.
Namespace prints
Public Class pdfPrintProcessor 'pdf印刷用クラス

    ''' <summary>
    ''' The window is looked up by its title only, because the class name is passed as vbNullString;
    ''' a zero result means no agent window is open.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32.dll" _
    Alias "FindWindow" _
    (ByVal lpClassName As String, _
     ByVal lpWindowName As String) _
     As IntPtr
    ' SendMessageの宣言  (←ここが重要)
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
                            (ByVal hWnd As IntPtr, _
                            ByVal wMsg As Integer, _
                            ByVal wParam As Integer, _
                            ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' This overload lets sendData pass COPYDATASTRUCT by reference as lParam, as WM_COPYDATA
    ''' requires.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
                            (ByVal hWnd As IntPtr, _
                            ByVal wMsg As Integer, _
                            ByVal wParam As Integer, _
                            ByRef lParam As COPYDATASTRUCT) As Integer

    ''' <summary>
    ''' This is the layout sent with WM_COPYDATA: dwData is always 0 here, and cbData gives the byte
    ''' count the receiver reads from lpData.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Public dwData As Integer
        Public cbData As Integer
        Public lpData As String
    End Structure

    Public Const WM_USER As Integer = &H400
    Public Const WM_COPYDATA As Integer = &H4A

    ''' <summary>
    ''' These are the paths of the source PDFs in merge order; Print and Preview do nothing while
    ''' the list is Nothing or empty.
    ''' </summary>
    Private vItems As ArrayList = Nothing
    Public Property Items As ArrayList
        Get
            Return vItems
        End Get
        Set(value As ArrayList)
            vItems = value
        End Set
    End Property

    Public Sub Print(pConn As OleDb.OleDbConnection, pTitle As String, pPrintCount As Integer)
        Dim pdfFilename As String = String.Empty
        Try
            If vItems Is Nothing Then Exit Sub
            If vItems.Count < 1 Then Exit Sub

            '印刷ファイルを結合する
            pdfFilename = getConcatPDFname()
            ' If sendData throws, the tmpFiles.Add below is skipped and the merged file is not
            ' recorded for deletion.
            sendData(pConn, pTitle, pdfFilename, pPrintCount)
            '一時ファイル削除のためにそこに保持しておく
            tmpFiles.Add(pdfFilename)
        Catch pEx As et7Exception
            Throw pEx
        Catch pEx2 As Exception
            Throw pEx2
        End Try
    End Sub

    ''' <summary>
    ''' pdf結合
    ''' </summary>
    Private Function getConcatPDFname() As String
        Dim currentPage As Int32
        Dim i As Int32
        Dim r As iTextSharp.text.pdf.PdfReader = Nothing
        Dim doc As iTextSharp.text.Document = Nothing
        Dim writer As iTextSharp.text.pdf.PdfCopy = Nothing
        Dim page As iTextSharp.text.pdf.PdfImportedPage = Nothing
        Dim form As iTextSharp.text.pdf.PRAcroForm = Nothing
        Dim pdf As String = String.Empty
        Dim pdfPath As String = String.Empty


        Try
            ' Each path is opened in turn, and all of its pages are appended; with files of 3 and
            ' 2 pages the output holds 5 pages, the first file's pages first.
            For currentPage = 0 To vItems.Count - 1
                r = New iTextSharp.text.pdf.PdfReader(CStr(vItems(currentPage)))
                ' Only the first file sets the new document's page size (its page 1, with
                ' rotation) and the copied metadata.
                If currentPage = 0 Then

                    Dim pageSize As iTextSharp.text.Rectangle = r.GetPageSizeWithRotation(1)
                    doc = New iTextSharp.text.Document(pageSize)
                    ' GetTempFileName creates an empty file at pdfPath, and the merged output is
                    ' written to a second name with .pdf appended, so two files exist on disk.
                    pdfPath = System.IO.Path.GetTempFileName
                    pdf = pdfPath & ".pdf"
                    writer = New iTextSharp.text.pdf.PdfCopy(doc, New System.IO.FileStream(pdf, System.IO.FileMode.Create))
                    doc.Open()
                    doc.AddKeywords(CStr(r.Info("Keywords")))
                    doc.AddAuthor(CStr(r.Info("Author")))
                    doc.AddTitle(CStr(r.Info("Title")))
                    doc.AddCreator(CStr(r.Info("Creator")))
                    doc.AddSubject(CStr(r.Info("Subject")))
                End If

                For i = 1 To r.NumberOfPages
                    page = writer.GetImportedPage(r, i)
                    writer.AddPage(page)
                Next
                ' Form fields are copied only from source files that have an AcroForm.
                form = r.AcroForm
                If form IsNot Nothing Then
                    writer.CopyAcroForm(r)
                End If
                r.Close()
            Next
            ' Closing writer and then doc completes the merged file before its name is returned;
            ' the Finally block then passes them and the last reader to DestroyObject.
            If (writer IsNot Nothing) Then writer.Close()
            If (doc IsNot Nothing) Then doc.Close()
            ' tmpFiles is created here only when it does not exist yet, and only then is the
            ' extensionless temp file recorded; the callers add the .pdf name themselves.
            If tmpFiles Is Nothing Then
                tmpFiles = New ArrayList
                tmpFiles.Add(pdfPath)
            End If
            Return pdf
        Catch pEx As et7Exception
            Throw pEx
        Catch pEx2 As Exception
            Throw pEx2
        Finally
            DestroyObject(writer)
            DestroyObject(doc)
            DestroyObject(r)
        End Try
    End Function

    ''' <summary>
    ''' 印刷エージェントとデータの授受
    ''' </summary>
    ''' <param name="pTitle">バナータイトル</param>
    ''' <param name="pFileName">印刷ファイル</param>
    Private Sub sendData(pConn As OleDb.OleDbConnection, pTitle As String, pFileName As String, pPrintCount As Integer)
        Dim cds As COPYDATASTRUCT
        Dim buff As Byte()
        Dim iLen As Integer
        Dim result As Integer = 0
        Dim hWnd As Integer = 0
        Dim sb As System.Text.StringBuilder = Nothing
        Dim usingPog As USING_PROGRAMS = USING_PROGRAMS.Standard '使用する印刷プログラム
        Dim pdfHwnd As Integer = 0
        Dim printProg As config.clsConfig.PRINT_PROGRAM_DIV
        Dim doc As New System.Drawing.Printing.PrintDocument

        Try
            ' A missing merged file ends the call without any message to the agent.
            If System.IO.File.Exists(pFileName) = False Then Exit Sub

            hWnd = FindWindow(vbNullString, "focus 印刷エージェント")
            ' When the agent window is absent, e7w.exe is started with the configured print
            ' program number as its argument, and after a fixed 2-second wait the window is
            ' searched once more; if it is still absent, error 299 is raised.
            If hWnd = 0 Then
                'ない場合はその場で起動して、再度チェック。
                printProg = config.clsConfig.PRINT_PROGRAM_DIV.Auto
                printProg = config.clsConfig.getPrintProgramDiv(pConn, config.clsConfig.PDF_OUTPUT_MODE.Print)
                StartProcess(Application.StartupPath & "\e7w\e7w.exe", CInt(printProg).ToString, True, False)
                System.Threading.Thread.Sleep(2000)
                hWnd = FindWindow(vbNullString, "focus 印刷エージェント")
                If hWnd = 0 Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 299, False, "focus 印刷エージェントの起動が確認できませんでした。", MessageBoxIcon.Error, MessageBoxButtons.OK)
                End If
            End If

            '印刷プロセスなしで実行する場合
            usingPog = getUsingProgram(config.clsConfig.PDF_OUTPUT_MODE.Print, conn)
            ' ReaderDirect and Foxit print the file themselves and return before the agent is
            ' contacted; Standard first prepares the Acrobat automation object and then, like any
            ' other value, falls through to the agent message.
            Select Case usingPog
                Case USING_PROGRAMS.ReaderDirect
                    ' The switches /n /s /h /t make Acrobat Reader print the quoted file to the
                    ' named printer, and that printer is the default one read from a new
                    ' PrintDocument.
                    StartProcess(AcroRd32Path, "/n /s /h /t """ & pFileName & """ """ & doc.PrinterSettings.PrinterName & """", False, False)
                    Exit Sub
                Case USING_PROGRAMS.Foxit
                    StartProcess(FoxItPath, "/p """ & pFileName & """", False, False)
                    Exit Sub
                Case USING_PROGRAMS.Standard
                    '印刷のためにAcrobatStandardの準備
                    Try
                        'usingPogramチェックは、プリント用のだからプリントで判定
                        If getUsingProgram(config.clsConfig.PDF_OUTPUT_MODE.Print, conn) = USING_PROGRAMS.Standard Then
                            'すでに起動している可能性あり
                            '一旦フォアグラウンドで起動する
                            AcrobatStandardObject = getAcrobatWorker(AcrobatStandardObject, "AcroExch.App", True)
                        End If
                    Catch pEx As et7Exception
                        Throw pEx
                    Catch pEx2 As Exception
                        Throw pEx2
                    End Try
            End Select


            '印刷エージェントへ送信！！
            sb = New System.Text.StringBuilder
            sb.Append(CInt(config.clsConfig.getPrintProgramDiv(pConn, config.clsConfig.PDF_OUTPUT_MODE.Print)).ToString) 'ExcutePrtCコマンドの時、使われる。
            sb.Append(",")
            sb.Append(pFileName)
            sb.Append(",")
            sb.Append(pPrintCount.ToString)
            sb.Append(",")
            sb.Append(pTitle)

            ' cbData counts the bytes in the system default ANSI encoding plus one for a
            ' terminating null, so a 10-byte text gives cbData 11.
            buff = System.Text.Encoding.Default.GetBytes(sb.ToString)
            iLen = buff.Length

            cds.dwData = 0
            cds.lpData = sb.ToString
            cds.cbData = iLen + 1
            ' SendMessage returns only after the agent window has handled the message; the result
            ' is stored but nothing reads it.
            result = SendMessage(hWnd, WM_COPYDATA, 0, cds)

        Catch pEx As et7Exception
            ' An et7Exception, including error 299 from above, passes through unchanged, while any
            ' other failure is wrapped as error 300 with the original as the inner exception.
            Throw pEx
        Catch pEx2 As Exception
            '印刷エージェントを起動の失敗通知を返すわ。。
            '印刷いまでてな～い
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 300, False, "focus 印刷エージェントとの通信時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, pEx2)
        End Try
    End Sub

    ''' <summary>
    ''' プレビュー表示
    ''' </summary>
    Public Sub Preview(pConn As OleDb.OleDbConnection, pForm As System.Windows.Forms.Form)
        Dim cmd As String = String.Empty
        Dim param As String = String.Empty
        Dim exitCode As Integer = 0
        Dim ret As String = String.Empty
        Try
            If vItems Is Nothing Then Exit Sub
            If vItems.Count < 1 Then Exit Sub

            ' Standard starts Acrobat in the foreground and uses e7vs, Reader and ReaderDirect
            ' share e7vr, and every other program uses e7vf.
            Select Case getUsingProgram(config.clsConfig.PDF_OUTPUT_MODE.Preview, conn)
                Case USING_PROGRAMS.Standard
                    'すでに起動している可能性あり
                    '一旦フォアグラウンドで起動する
                    AcrobatStandardObject = getAcrobatWorker(AcrobatStandardObject, "AcroExch.App", True)
                    cmd = Application.StartupPath & "\e7w\e7vs\e7vs.exe"
                Case USING_PROGRAMS.Reader, USING_PROGRAMS.ReaderDirect
                    cmd = Application.StartupPath & "\e7w\e7vr\e7vr.exe"
                Case Else
                    cmd = Application.StartupPath & "\e7w\e7vf\e7vf.exe"
            End Select

            ' The merge runs after the viewer is chosen; the viewer process is waited on with
            ' pForm, and the merged file is listed in tmpFiles only when that wait returns without
            ' an exception.
            ret = getConcatPDFname()
            exitCode = getProcessExitCodeWithWaitWindow(cmd, ret, pForm, "")
            '破棄対象ファイル
            tmpFiles.Add(ret)
        Catch pEx As et7Exception
            Throw pEx
        Catch pEx2 As Exception
            Throw pEx2
        End Try
    End Sub
End Class
End Namespace
