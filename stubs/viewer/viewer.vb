' Stand-in for focus's PDF viewers e7w\e7vs\e7vs.exe, e7w\e7vr\e7vr.exe and e7w\e7vf\e7vf.exe
' (programs that are not here). A preview starts one of them with the merged PDF as its argument
' and waits for it to end (prints/pdfPrintProcessor.Preview). This one shows nothing: it copies
' the PDF it is handed into the folder named by the environment variable FOCUS_VIEWER_DIR, when
' that is set, so that a preview can be checked, and ends.
Imports System.IO

Module viewer

    Function Main(ByVal pArgs() As String) As Integer
        Dim vDir As String = Environment.GetEnvironmentVariable("FOCUS_VIEWER_DIR")
        If pArgs.Length < 1 OrElse String.IsNullOrEmpty(vDir) Then Return 0
        Directory.CreateDirectory(vDir)
        File.Copy(pArgs(0), Path.Combine(vDir, Path.GetFileName(pArgs(0))), True)
        Return 0
    End Function

End Module
