' Stand-in for Adobe Acrobat's automation object AcroExch.App (a COM server of a PDF viewer, which
' is not to be had here). There is no COM: CreateObject("AcroExch.App") finds this class by its
' ProgId. Only the member the code calls; there are no open documents to close.
Namespace Global.AcroExch

    <System.Runtime.InteropServices.ProgId("AcroExch.App")>
    Public Class App

        Public Sub CloseAllDocs()
        End Sub

    End Class

End Namespace
