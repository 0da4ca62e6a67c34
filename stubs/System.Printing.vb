' Stand-in for System.Printing (a print queue of Windows), which Mono does not have.
' Only the members util.watchPrintJob and modCommon.watchPrintJob call. This machine has no
' print queue, so the default queue holds no jobs.
Namespace Global.System.Printing

    Friend Class LocalPrintServer
        Public ReadOnly Property DefaultPrintQueue As PrintQueue = New PrintQueue
    End Class

    Friend Class PrintQueue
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
