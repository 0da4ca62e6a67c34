' Stand-in for System.Printing (a print queue of Windows), which Mono does not have.
' Only the members util.watchPrintJob and modCommon.watchPrintJob call. This machine has no
' print queue, so the default queue holds no jobs, and Dispose has nothing to release.
Namespace Global.System.Printing

    Friend MustInherit Class PrintSystemObject
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class LocalPrintServer
        Inherits PrintSystemObject

        Public ReadOnly Property DefaultPrintQueue As PrintQueue = New PrintQueue
    End Class

    Friend Class PrintQueue
        Inherits PrintSystemObject

        Private ReadOnly vJobs As New List(Of PrintSystemJobInfo)

        Public Sub Refresh()
        End Sub

        Public ReadOnly Property NumberOfJobs As Integer
            Get
                Return vJobs.Count
            End Get
        End Property

        Public Function GetPrintJobInfoCollection() As IEnumerable(Of PrintSystemJobInfo)
            Return vJobs
        End Function
    End Class

    Friend Class PrintSystemJobInfo
        Public Property Name As String = String.Empty
    End Class

End Namespace
