''' <summary>
''' Bundles the services an application passes around: system info, the template message object, the
''' logger, a utility object and a database item. All five are supplied together at construction and
''' exposed as settable properties. getMsgTable creates the ResourceManager that message objects use
''' for text lookup.
''' </summary>
Public Class core
    Implements System.IDisposable

    Private vSystemInfo As systemInfoItem = Nothing
    Private vMsgItem As appException = Nothing
    Private vLogItem As logCtrl = Nothing
    Private vUtilItem As util = Nothing
    Private vDbItem As dbItems.dbItem = Nothing

    Public Property SystemInfo() As systemInfoItem
        Get
            Return vSystemInfo
        End Get
        Set(ByVal Value As systemInfoItem)
            vSystemInfo = Value
        End Set
    End Property

    Public Property MsgItem() As appException
        Get
            Return vMsgItem
        End Get
        Set(ByVal Value As appException)
            vMsgItem = Value
        End Set
    End Property

    Public Property LogItem() As logCtrl
        Get
            Return vLogItem
        End Get
        Set(ByVal Value As logCtrl)
            vLogItem = Value
        End Set
    End Property

    Public Property UtilItem() As util
        Get
            Return vUtilItem
        End Get
        Set(ByVal Value As util)
            vUtilItem = Value
        End Set
    End Property

    Public Property DBitem() As dbItems.dbItem
        Get
            Return vDbItem
        End Get
        Set(ByVal Value As dbItems.dbItem)
            vDbItem = Value
        End Set
    End Property

    Sub New(ByVal pSystemInfo As systemInfoItem, _
            ByVal pMsgItem As appException, _
            ByVal pUtilItem As util, _
            ByVal pLogItem As logCtrl, _
            ByVal pDbItem As drabeTia.dbItems.dbItem)

        vSystemInfo = pSystemInfo
        vMsgItem = pMsgItem
        vUtilItem = pUtilItem
        vLogItem = pLogItem
        vDbItem = pDbItem

    End Sub

    ''' <summary>
    ''' The base name is the executing assembly's simple name, a dot and the given file name. For
    ''' example, an assembly named drabeTia with msg gives drabeTia.msg. The resources are then
    ''' searched in that same assembly, the one containing this class.
    ''' </summary>
    Public Shared Function getMsgTable(ByVal pResourceFileName As String) As Resources.ResourceManager

        Dim tAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        Return New Resources.ResourceManager(tAssembly.GetName().Name & "." & pResourceFileName, tAssembly)

    End Function

    ''' <summary>
    ''' Any exception from the finalizer call or the wait for garbage collection is caught and
    ''' discarded, so callers see no error from Dispose.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            Me.Finalize()
            GC.WaitForFullGCComplete()
        Catch ex As Exception

        End Try
    End Sub
End Class
