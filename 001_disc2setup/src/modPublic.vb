''' <summary>
''' Holds setup-wide constants and shared path variables, plus DestroyObject. DestroyObject disposes
''' an object when its type exposes a public instance Dispose and always returns Nothing, so callers
''' write x = DestroyObject(x) to clear their own reference.
''' </summary>
Module modPublic

    Public Const CONFIG_FILE As String = "setup.cfg"
    Public Const APL_TITLE As String = "focus セットアップ"

    Public Const IS_SHOW_PROGRESS As Boolean = True

    ''' <summary>
    ''' Shared mutable paths that start as String.Empty.
    ''' </summary>
    Public LsdtPath As String = String.Empty
    Public materialPath As String = String.Empty

    ''' <summary>
    ''' Example: a FileInfo has no Dispose member, so it is only dropped; an OleDbCommand is
    ''' disposed. In both cases the return is Nothing.
    ''' </summary>
    Public Function DestroyObject(ByVal p As Object) As Object
        'メソッド内で使用する変数
        Dim minfo() As Reflection.MemberInfo 'クラスのメンバ情報を格納
        Dim pType As Type = Nothing 'Inspectionオブジェクトの型情報

        Try
            If p Is Nothing Then Return Nothing

            'Inspectionクラスにメンバ変数と公開されたDisposeメソッドがあるか調べる
            pType = p.GetType()
            ' A public instance Dispose on the object's own type or a base class counts.
            minfo = pType.GetMember("Dispose", Reflection.MemberTypes.Method, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)

            'Inspectionクラスに内部動作する情報が存在する場合はDispose手続きを呼び出す
            If minfo.Length > 0 Then DirectCast(p, IDisposable).Dispose()

            'チェック用に指定されたオブジェクトを破棄する
            p = Nothing

            Return Nothing 'DestroyObject()メソッドは必ずNothingを返す

        Catch exp As Exception
            Throw exp
        End Try
    End Function

End Module
