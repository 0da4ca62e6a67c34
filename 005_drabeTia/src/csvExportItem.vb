' Base class for writing an export file. Export opens FileName with Shift_JIS encoding,
' overwriting any existing file, then calls the overridable ExportHeader, ExportBody and
' ExportFooter hooks in that order on one writer. The hooks are empty here, so subclasses must
' supply all content, with the DataSet property available to them.
Imports System.Data
Imports drabeTia.util
Imports System.Text
Imports System.IO

Public Class csvExportItem

    Protected vFileName As String
    Protected vDataSet As DataSet

    Public Property FileName() As String
        Get
            Return vFileName
        End Get
        Set(ByVal Value As String)
            vFileName = Value
        End Set
    End Property

    Public Property DataSet() As DataSet
        Get
            Return vDataSet
        End Get
        Set(ByVal Value As DataSet)
            vDataSet = Value
        End Set
    End Property

    Public Sub New()
        vFileName = String.Empty
        vDataSet = Nothing
    End Sub

    Public Sub Export()
        Dim sw As StreamWriter = Nothing

        Try

            ' The False argument means overwrite rather than append; an empty or invalid FileName
            ' makes this constructor throw, and the exception is rethrown.
            sw = New StreamWriter(vFileName, False, Encoding.GetEncoding("Shift_JIS"))
            ExportHeader(sw)
            ExportBody(sw)
            ExportFooter(sw)
        Catch ex As Exception
            Throw ex
        Finally
            ' Closing the writer in Finally flushes and releases the file even when a hook throws.
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
            End If
            sw = DestroyObject(sw)
        End Try
    End Sub

    Protected Overridable Sub ExportHeader(ByVal pSw As StreamWriter)

    End Sub

    Protected Overridable Sub ExportBody(ByVal pSw As StreamWriter)

    End Sub

    Protected Overridable Sub ExportFooter(ByVal pSw As StreamWriter)

    End Sub

End Class
