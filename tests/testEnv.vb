Imports System.Collections.Concurrent
Imports System.IO
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The folder the programs take as the Windows drive (SystemDrive), made once per test run.
''' </summary>
Public Module testEnv

    Private vDrive As String = Nothing
    Private ReadOnly vUiWork As New BlockingCollection(Of Action)
    Private vUiThread As Thread = Nothing

    ''' <summary>
    ''' Runs a test's forms on one thread for the whole run (xunit moves tests between threads, and
    ''' the forms of one test must not meet the message loop of another), and rethrows its failure.
    ''' </summary>
    Public Sub OnUiThread(ByVal pAction As Action)
        Dim vError As ExceptionDispatchInfo = Nothing
        If vUiThread Is Nothing Then
            vUiThread = New Thread(Sub()
                                       For Each vWork As Action In vUiWork.GetConsumingEnumerable()
                                           vWork()
                                       Next
                                   End Sub)
            vUiThread.IsBackground = True
            vUiThread.SetApartmentState(ApartmentState.STA)
            vUiThread.Start()
        End If
        Using vDone As New ManualResetEventSlim
            vUiWork.Add(Sub()
                            Try
                                pAction()
                            Catch ex As Exception
                                vError = ExceptionDispatchInfo.Capture(ex)
                            Finally
                                vDone.Set()
                            End Try
                        End Sub)
            vDone.Wait()
        End Using
        If vError IsNot Nothing Then vError.Throw()
    End Sub

    Public Function SystemDrive() As String
        If vDrive Is Nothing Then
            vDrive = Path.Combine(Path.GetTempPath(), "focus-tests-" & Process.GetCurrentProcess().Id, "C:")
            Directory.CreateDirectory(vDrive)
            Environment.SetEnvironmentVariable("SystemDrive", vDrive)
        End If
        Return vDrive
    End Function

    ''' <summary>
    ''' Starts focus's jobs behind its licence check: sets what frmMain would have set (a new
    ''' focus-s.mdb from the shipped schema connected through ConnectToMDB, the message and log
    ''' objects, an empty contract, the public folders) and returns the connection.
    ''' </summary>
    Public Function StartBehindLicence() As Object
        Dim vDrive As String = SystemDrive()
        Dim vPath As String = Path.Combine(vDrive, "focus", "focus-s.mdb")
        focus.modDB.DisconnectMDB(focus.modPublic.conn)
        MakeDatabase(vPath, "focus-s.sql")
        focus.modPublic.conn = focus.modDB.ConnectToMDB(Nothing, vPath)
        focus.modPublic.oMsg = New focus.et7Exception
        ' a log of its own each time: one made in the same second may still be open
        If focus.modPublic.oLog Is Nothing Then focus.modPublic.oLog = New focus.utils.logCtrl(vDrive & "\focus\log", "tests-" & Guid.NewGuid().ToString("N") & ".log")
        focus.modPublic.oSys = New focus.contructs.Contruct
        focus.modPublic.tmpFiles = New ArrayList
        focus.modPublic.LsdtPath = Path.Combine(vDrive, "plsdt")
        focus.modPublic.MaterialPath = Path.Combine(vDrive, "focus資料")
        Directory.CreateDirectory(focus.modPublic.LsdtPath)
        Directory.CreateDirectory(focus.modPublic.MaterialPath)
        Return focus.modPublic.conn
    End Function

    ''' <summary>
    ''' Makes a database file from a schema shipped with the program (db\*.sql beside the test),
    ''' with sqlite3 as the README does.
    ''' </summary>
    Public Sub MakeDatabase(ByVal pPath As String, ByVal pSchema As String)
        Directory.CreateDirectory(Path.GetDirectoryName(pPath))
        File.Delete(pPath)
        Dim vInfo As New ProcessStartInfo("sqlite3", """" & pPath & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using vProcess As Process = Process.Start(vInfo)
            vProcess.StandardInput.Write(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db", pSchema)))
            vProcess.StandardInput.Close()
            vProcess.WaitForExit()
        End Using
    End Sub

End Module
