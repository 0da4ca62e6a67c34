Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The folder the programs take as the Windows drive (SystemDrive), made once per test run.
''' </summary>
Public Module testEnv

    Private vDrive As String = Nothing

    Public Function SystemDrive() As String
        If vDrive Is Nothing Then
            vDrive = Path.Combine(Path.GetTempPath(), "focus-tests-" & Process.GetCurrentProcess().Id, "C:")
            Directory.CreateDirectory(vDrive)
            Environment.SetEnvironmentVariable("SystemDrive", vDrive)
        End If
        Return vDrive
    End Function

End Module
