Imports System.IO

Namespace utils
''' <summary>
''' csv出力項目クラス
''' </summary>
''' <remarks></remarks>
Public Class csvExportItem

#Region "プロパティ"
    ''' <summary>出力ファイル名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileName() As String
        Get
            Return vFileName
        End Get
        Set(ByVal value As String)
            vFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Protected so that subclasses can read the target path directly. Export opens this path in
    ''' overwrite mode.
    ''' </summary>
    Protected vFileName As String

    ''' <summary>出力するデータセット</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataSet() As DataSet
        Get
            Return vDataSet
        End Get
        Set(ByVal value As DataSet)
            vDataSet = value
        End Set
    End Property
    ''' <summary>
    ''' Not read anywhere in this class; it is left for the overridden export steps to use.
    ''' </summary>
    Protected vDataSet As DataSet
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        vFileName = String.Empty
        vDataSet = Nothing
    End Sub
#End Region

#Region "データ出力関数"
    ''' <summary>データセットの出力</summary>
    ''' <remarks></remarks>
    Public Sub Export()
        Dim sw As StreamWriter = Nothing

        Try
            ' Append is False, so an existing file is overwritten, and text is encoded as
            ' Shift_JIS with the encoder's fallback for characters it lacks. An empty FileName
            ' makes the StreamWriter constructor throw ArgumentException.
            sw = New StreamWriter(Me.vFileName, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            ' Header, body and footer always run in this order on one writer. The base versions
            ' write nothing, so calling Export on csvExportItem itself leaves an empty file.
            ExportHeader(sw)
            ExportBody(sw)
            ExportFooter(sw)

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            ' Close runs even when a step throws and flushes whatever was already written, so a
            ' failed export can leave a partial file behind.
            If sw Is Nothing = False Then
                sw.Close()
            End If
            sw = DestroyObject(sw)
        End Try
    End Sub

    ''' <summary>ヘッダー部の出力</summary>
    ''' <param name="pSw"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub ExportHeader(ByVal pSw As StreamWriter)
    End Sub

    ''' <summary>ボディ部の出力</summary>
    ''' <param name="pSw"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub ExportBody(ByVal pSw As StreamWriter)
    End Sub

    ''' <summary>フッダー部の出力</summary>
    ''' <param name="pSw"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub ExportFooter(ByVal pSw As StreamWriter)
    End Sub
#End Region

End Class
End Namespace
