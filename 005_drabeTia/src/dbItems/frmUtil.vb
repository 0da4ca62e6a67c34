' Saves and restores each form's position, size, window state and panel sizes in a per-user
' registry key, and offers helpers for clearing, searching and enumerating controls, driving
' status labels and progress bars, appending to log boxes and suspending repaint. The key path is
' always general path, then form path, then form name, and it is opened through
' vSystemInfo.getUserRegistory. InitializeForm reads the values that FinalizeForm and savePanel
' write, so both must build the same path. The instance keeps a running count of cleared ListView
' rows across calls to clearListViewItems, used to decide when to force a garbage collection.
Imports System.Windows.Forms
Imports System.Data.Common
Imports drabeTia.dbItems

Namespace dbItems
    ''' <summary>
    ''' Base Class for Treating Forms and Controls.
    ''' </summary>
    ''' <remarks>
    ''' <para>History:2011/11/11 Created</para>
    ''' </remarks>
    Public Class frmUtil
        ''' <summary>
        ''' Set Redraw Control Flag State Message
        ''' </summary>
        Public Const WM_SETREDRAW As Integer = 11

        'APIコールの際、リターンとして返される bool_False 変数
        Public Const Win32False As Integer = 0
        'APIコールの際、リターンとして返される bool_True 変数
        Public Const Win32True As Integer = 1

        ''' <summary>
        ''' Send A Window Message
        ''' </summary>
        ''' <returns>Message ID</returns>
        Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
(ByVal hWnd As IntPtr, _
 ByVal msg As Integer, _
 ByVal wParam As Integer, _
 ByVal lParam As Integer) As IntPtr

        ''' <summary>
        ''' Current DB Connection
        ''' </summary>
        Protected vConn As DbConnection = Nothing

        ''' <summary>
        ''' 全体的な設定レジストリの管理場所
        ''' </summary>
        Protected vGeneralRegistoryPath As String = String.Empty

        ''' <summary>
        ''' この画面の設定レジストリの管理場所
        ''' </summary>
        Protected vFormRegistoryPath As String = String.Empty


        ''' <summary>
        ''' 画面テーマ
        ''' </summary>
        Protected vThemeItem As themeItem = Nothing

        ''' <summary>
        ''' システム情報
        ''' </summary>
        Protected vSystemInfo As systemInfoItem = Nothing

        ''' <summary>
        ''' メモリクリアを行う行数
        ''' </summary>
        Protected vGCLineCount As Integer = 1000

        ''' <summary>
        ''' 現在のメモリクリアをカウントするカウンタ
        ''' </summary>
        Protected vClearedCount As Integer = 0


        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="pGeneralRegistoryPath">Application Identity</param>
        ''' <param name="pconn">DbConnection</param>
        Sub New(ByVal pGeneralRegistoryPath As String, ByVal pformRegistoryPath As String, ByVal pConn As DbConnection, ByVal pTheme As themeItem, ByVal pSystemInfo As systemInfoItem, _
                ByVal pGCLineCount As Integer)
            ' The two registry path parts, the theme and the system info are kept for every later
            ' load and save; vSystemInfo must not be Nothing, because each registry access and
            ' getFormTitle go through it.
            vGeneralRegistoryPath = pGeneralRegistoryPath
            vFormRegistoryPath = pformRegistoryPath
            vConn = pConn
            vThemeItem = pTheme
            vSystemInfo = pSystemInfo
            vGCLineCount = pGCLineCount
        End Sub

        ''' <summary>
        ''' フォームの初期化処理を実行します。
        ''' </summary>
        ''' <param name="f">フォーム</param>
        ''' <param name="pIconName">アイコン名</param>
        ''' <param name="pName">フォーム名称</param>
        ''' <remarks>
        ''' <para>History:2010/07/14 Created</para>
        ''' </remarks>
        Public Sub InitializeForm(ByVal pRM As System.Resources.ResourceManager, ByVal pIconName As String, ByVal f As System.Windows.Forms.Form, ByVal pName As String, Optional ByVal isMaxmized As Boolean = False)
            ' Values read here were stored as strings by FinalizeForm and savePanel, and each
            ' GetValue result is converted to Integer or FormWindowState on assignment; the form's
            ' current value is the default when a name is missing.
            Dim iKey As Microsoft.Win32.RegistryKey = Nothing
            Dim iControl As System.Windows.Forms.Control
            Dim iList As System.Windows.Forms.ListView
            Dim iPn As Panel
            Dim iState As FormWindowState = FormWindowState.Normal
            Dim iTop As Integer = 0
            Dim iLeft As Integer = 0
            Dim iDefaultState As FormWindowState = FormWindowState.Normal

            Try
                iKey = vSystemInfo.getUserRegistory(vGeneralRegistoryPath & "\" & vFormRegistoryPath & "\" & f.Name)
                iLeft = iKey.GetValue("Left", f.Left)
                iTop = iKey.GetValue("Top", f.Top)
                ' A negative stored position is pulled to 0, and a position past the working area
                ' keeps the form's designer position; for example, with a 1920-wide working area a
                ' stored Left of 2500 is ignored and Left stays unchanged.
                If iLeft < 0 Then
                    f.Left = 0
                ElseIf iLeft <= Screen.GetWorkingArea(f).Width Then
                    f.Left = iLeft
                End If
                If iTop < 0 Then
                    f.Top = 0
                ElseIf iTop <= Screen.GetWorkingArea(f).Height Then
                    f.Top = iTop
                End If

                f.Width = iKey.GetValue("Width", f.Width)
                f.Height = iKey.GetValue("Height", f.Height)
                If Not pIconName = String.Empty Then
                    f.Icon = DirectCast(pRM.GetObject(pIconName), System.Drawing.Icon)
                End If

                ' The optional flag only chooses the default used when no State value has been
                ' stored yet.
                If isMaxmized Then
                    iDefaultState = FormWindowState.Maximized
                Else
                    iDefaultState = FormWindowState.Normal
                End If
                iState = iKey.GetValue("State", iDefaultState)
                ' Only Maximized is restored; any other stored state, including Minimized, opens
                ' the form as Normal.
                If iState = FormWindowState.Maximized Then
                    f.WindowState = iState
                Else
                    f.WindowState = FormWindowState.Normal
                End If

                ' Each Panel anywhere in the control tree gets its saved width and height, keyed
                ' by form name and panel name.
                For Each iPn In getPanel(f)
                    iPn = loadPanel(f.Name, iPn)
                Next
                f.Text = getFormTitle(pName)

                ' Grid lines follow the theme on every nested ListView; with no theme the designer
                ' setting is kept.
                For Each iList In getListView(f)
                    If Not vThemeItem Is Nothing Then iList.GridLines = vThemeItem.IsShowGrid
                Next

                If Not vThemeItem Is Nothing Then
                    vThemeItem.setTheme(f)
                End If
            Catch ex As Exception
                ' Any failure while loading is rethrown as a new Exception whose message is a
                ' fixed prefix followed by the original message.
                Throw New Exception("フォームロード時にエラーが発生しました。" & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' フォームタイトル取得
        ''' </summary>
        Public Function getFormTitle(ByVal pName As String) As String
            ' With a name the title becomes the name in 【】 brackets, a space, then the application
            ' title, for example 【Orders】 followed by the application title; an empty name gives
            ' the application title alone.
            Try
                If pName = String.Empty Then
                    Return vSystemInfo.getAplTitle
                Else
                    Return "【" + pName + "】 " + vSystemInfo.getAplTitle
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' フォームの終了処理を実行します。
        ''' </summary>
        ''' <param name="e">イベント</param>
        ''' <returns>True:キャンセル</returns>
        ''' <remarks>
        ''' <para>History:2010/07/14 Created</para>
        ''' </remarks>
        Public Function FinalizeForm(ByVal f As System.Windows.Forms.Form, ByVal e As System.Windows.Forms.FormClosingEventArgs) As Boolean
            Dim iKey As Microsoft.Win32.RegistryKey = Nothing
            Dim iState As FormWindowState = FormWindowState.Normal
            Dim iComponent As Panel
            Try
                ' A close with CloseReason.None returns True without saving anything, which by the
                ' documented contract means the close is cancelled.
                If e.CloseReason = CloseReason.None Then
                    Return True
                End If
                iKey = vSystemInfo.getUserRegistory(vGeneralRegistoryPath & "\" & vFormRegistoryPath & "\" & f.Name)
                ' Negative coordinates are clamped to 0 on the form itself before saving, so the
                ' next InitializeForm never reads a negative value.
                If f.Left < 0 Then
                    f.Left = 0
                End If
                If f.Top < 0 Then
                    f.Top = 0
                End If
                ' When maximized, only State is written, so Left, Top, Width and Height keep the
                ' values from the last normal-state close and serve as the restore bounds next
                ' time.
                If f.WindowState = FormWindowState.Maximized Then
                    iState = f.WindowState
                Else
                    iState = FormWindowState.Normal
                    iKey.SetValue("Left", f.Left.ToString, Microsoft.Win32.RegistryValueKind.String)
                    iKey.SetValue("Top", f.Top.ToString, Microsoft.Win32.RegistryValueKind.String)
                    iKey.SetValue("Width", f.Width.ToString, Microsoft.Win32.RegistryValueKind.String)
                    iKey.SetValue("Height", f.Height.ToString, Microsoft.Win32.RegistryValueKind.String)
                End If
                ' State is stored as the enum's integer text, for example 2 for Maximized, which
                ' InitializeForm converts back.
                iKey.SetValue("State", CInt(iState).ToString, Microsoft.Win32.RegistryValueKind.String)
                For Each iComponent In getPanel(f)
                    savePanel(f.Name, iComponent)
                Next
                Return False
            Catch ex As Exception
                ' After showing the error the function leaves the Try without a Return, so it
                ' returns the Boolean default, False.
                MessageBox.Show("フォームクローズ時にエラーが発生しました。" & vbCrLf & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function
        ''' <summary>
        ''' パネルサイズの保存処理
        ''' </summary>
        ''' <param name="pName">フォーム名称</param>
        ''' <param name="pPn">パネル</param>
        Public Sub savePanel(ByVal pName As String, ByVal pPn As Panel)
            Dim iKey As Microsoft.Win32.RegistryKey = Nothing
            ' Each panel's size goes under the form's key as the panel name plus _w and _h;
            ' loadPanel reads those same names, so panel names must be unique within a form.
            iKey = vSystemInfo.getUserRegistory(vGeneralRegistoryPath & "\" & vFormRegistoryPath & "\" & pName)
            iKey.SetValue(pPn.Name & "_w", pPn.Width.ToString, Microsoft.Win32.RegistryValueKind.String)
            iKey.SetValue(pPn.Name & "_h", pPn.Height.ToString, Microsoft.Win32.RegistryValueKind.String)
        End Sub
        ''' <summary>
        ''' フォーム内に存在するListViewコントロールをリストアップする
        ''' </summary>
        ''' <returns>ArrayList(Of ListView)</returns>
        Private Function getListView(ByVal f As Control) As ArrayList
            ' Walks the tree depth first; once a ListView is found its own children are not
            ' searched.
            Dim iChild As Control
            Dim iList As ArrayList = Nothing
            Dim iArrayList As New ArrayList
            For Each iChild In f.Controls
                If TypeOf iChild Is ListView Then
                    iArrayList.Add(iChild)
                ElseIf iChild.HasChildren Then
                    iList = Me.getListView(iChild)
                    If iList.Count > 0 Then
                        For Each iObj In iList
                            iArrayList.Add(iObj)
                        Next
                    End If
                End If
            Next
            Return iArrayList
        End Function
        ''' <summary>
        ''' フォーム内に存在するパネルコントロールをリストアップする
        ''' </summary>
        ''' <returns>ArrayList(Of Panel)</returns>
        Private Function getPanel(ByVal f As Control) As ArrayList
            ' Unlike getListView, a Panel is both added and searched, so nested panels are listed
            ' after their parent, and non-Panel containers such as GroupBox are searched without
            ' being added.
            Dim iChild As Control
            Dim iList As ArrayList = Nothing
            Dim iArrayList As New ArrayList
            For Each iChild In f.Controls
                If TypeOf iChild Is Panel Then
                    iArrayList.Add(iChild)
                End If
                If iChild.HasChildren Then
                    'GroupBoxも含める
                    iList = Me.getPanel(iChild)
                    If iList.Count > 0 Then
                        For Each iObj In iList
                            iArrayList.Add(iObj)
                        Next
                    End If
                End If
            Next
            Return iArrayList
        End Function
        ''' <summary>
        ''' パネルサイズの読込処理
        ''' </summary>
        ''' <param name="pName">フォーム名称</param>
        ''' <param name="pPn">パネル</param>
        Public Function loadPanel(ByVal pName As String, ByVal pPn As Panel) As Panel
            ' Returns the same panel it was given after setting its size; a missing value leaves
            ' that dimension unchanged.
            Dim iKey As Microsoft.Win32.RegistryKey = Nothing
            iKey = vSystemInfo.getUserRegistory(vGeneralRegistoryPath & "\" & vFormRegistoryPath & "\" & pName)
            pPn.Width = iKey.GetValue(pPn.Name & "_w", pPn.Width)
            pPn.Height = iKey.GetValue(pPn.Name & "_h", pPn.Height)
            Return pPn
        End Function
        ''' <summary>
        ''' コントロールをクリア
        ''' </summary>
        ''' <param name="c">親コントロール</param>
        Public Sub ClearControls(ByVal c As Control)
            ' Text boxes are emptied, list boxes lose their selection, and combo boxes select
            ' their first item when they have any, otherwise none.
            Try
                Dim iCont As Control
                For Each iCont In c.Controls
                    If TypeOf iCont Is TextBox Then
                        DirectCast(iCont, TextBox).Text = String.Empty
                    ElseIf TypeOf iCont Is ListBox Then
                        DirectCast(iCont, ListBox).SelectedIndex = -1
                    ElseIf TypeOf iCont Is ComboBox Then
                        If DirectCast(iCont, ComboBox).Items.Count > 0 Then
                            DirectCast(iCont, ComboBox).SelectedIndex = 0
                        Else
                            DirectCast(iCont, ComboBox).SelectedIndex = -1
                        End If
                    ElseIf TypeOf iCont Is lsTextBox Then
                        DirectCast(iCont, lsTextBox).Text = String.Empty
                    End If
                    ' Every child container is cleared recursively except NumericUpDown, whose
                    ' inner child controls are left untouched.
                    If iCont.HasChildren And Not TypeOf iCont Is NumericUpDown Then
                        ClearControls(iCont)
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("画面クリア時にエラーが発生しました。" & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Search a Control by Name
        ''' </summary>
        ''' <param name="c">Control which has child controls.</param>
        ''' <param name="pName">Control Name</param>
        ''' <returns>Control</returns>
        Public Shared Function getControlByName(ByVal c As Control, ByVal pName As String) As Control
            ' Depth-first search that tests the starting control itself, then each child before
            ' that child's descendants, and returns the first match or Nothing.
            Dim iCont As Control = Nothing
            Dim iCurrent As Control = Nothing
            Try
                If c.Name = pName Then
                    Return c
                End If
                For Each iCont In c.Controls()
                    If iCont.Name = pName Then
                        Return iCont
                    End If
                    If iCont.HasChildren() Then
                        iCurrent = getControlByName(iCont, pName)
                        If Not iCurrent Is Nothing Then
                            Return iCurrent
                        End If
                    End If
                Next
                Return Nothing
            Catch iEx As Exception
                Throw iEx
            End Try
        End Function
        ''' <summary>
        ''' Get All Controls in The Container
        ''' </summary>
        ''' <param name="top">Control Container</param>
        ''' <returns>All Controls in The Container</returns>
        Public Shared Function GetAllControls(ByVal top As Control) As Control()
            ' Builds a pre-order list: each control comes directly before all of its descendants,
            ' and the container passed in is not included.
            Dim ary As ArrayList = Nothing
            Try
                Dim iCont As Control
                ary = New ArrayList
                For Each iCont In top.Controls
                    'top の下のコントロールを列挙
                    ary.Add(iCont)
                    'iCont の下のコントロールすべてを列挙し、追加する
                    ary.AddRange(GetAllControls(iCont))
                Next
                Return DirectCast(ary.ToArray(GetType(Control)), Control())
            Catch iEx As Exception
                Throw iEx
            End Try
        End Function
        ''' <summary>
        ''' ListViewの中身をクリア処理、および状況に応じてGCを実行します。
        ''' </summary>
        Public Sub clearListViewItems(ByVal pList As lsListView)
            ' The row count is added before clearing and the counter is shared across all lists
            ' cleared through this instance; with vGCLineCount at 1000, clearing 600 rows and then
            ' 500 gives 1100, which forces a collection and resets the counter, while exactly 1000
            ' does not.
            Try
                vClearedCount += pList.Items.Count
                pList.Items.Clear()
                If vClearedCount > vGCLineCount Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    vClearedCount = 0
                End If
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub
        ''' <summary>
        ''' Display a Status Message and Do Events.
        ''' </summary>
        ''' <param name="pMsg">Message</param>
        ''' <param name="pTsl">StatusLabel</param>
        Public Shared Sub showStatusMessage(ByVal pMsg As String, ByVal pTsl As ToolStripStatusLabel)
            Try
                ' DoEvents lets the label repaint while the caller keeps the UI thread busy; a
                ' Nothing label does nothing.
                If Not pTsl Is Nothing Then
                    pTsl.Text = pMsg
                    System.Windows.Forms.Application.DoEvents()
                End If
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub
        ''' <summary>
        ''' Initialize Progress
        ''' </summary>
        ''' <param name="pMaxValue">Max Value</param>
        ''' <param name="pProgress">Progress Bar</param>
        ''' <param name="pStepValue">Step Value</param>
        ''' <param name="pInitialValue">Initial Value</param>
        Public Shared Sub InitialProgress(ByVal pMaxValue As Integer, ByVal pProgress As ToolStripProgressBar, Optional ByVal pStepValue As Integer = 1, Optional ByVal pInitialValue As Integer = 0)
            ' Maximum is set first, and an initial value below Minimum is raised to Minimum; a
            ' value outside the bar's range makes the Value setter throw, which is discarded
            ' together with the following Step assignment.
            Try
                pProgress.Maximum = pMaxValue
                If pProgress.Minimum > pInitialValue Then
                    pProgress.Value = pProgress.Minimum
                Else
                    pProgress.Value = pInitialValue
                End If
                pProgress.Step = pStepValue
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub
        ''' <summary>
        ''' Increment Progress
        ''' </summary>
        ''' <param name="pProgress">Progress Bar</param>
        Public Shared Sub IncrementProgress(ByVal pProgress As ToolStripProgressBar)
            Try
                ' A step that would pass Maximum snaps to Maximum instead; for example, with Value
                ' 98, Step 5 and Maximum 100 the bar is set to 100.
                If pProgress.Value + pProgress.Step > pProgress.Maximum Then
                    pProgress.Value = pProgress.Maximum
                Else
                    pProgress.Increment(pProgress.Step)
                End If
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub
        ''' <summary>
        ''' Out put log Message to Log Window (TextBox)
        ''' </summary>
        ''' <param name="pLog">Log Window</param>
        ''' <param name="pMsg">Message</param>
        Public Shared Sub outputLogToText(ByVal pLog As TextBox, ByVal pMsg As String)
            Try
                ' A line break is added only before the second and later messages, so the box
                ' never starts with an empty line; moving the caret to the end then scrolling
                ' keeps the newest message visible.
                If Not pLog.Text = String.Empty Then
                    pLog.AppendText(vbCrLf)
                End If
                pLog.AppendText(pMsg)
                pLog.SelectionStart = pLog.Text.Length
                pLog.ScrollToCaret()
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub
        ''' <summary>
        ''' Get File Path from Dialog
        ''' </summary>
        ''' <param name="pTxt">Text Box</param>
        ''' <param name="pDlg">Open File Dialog</param>
        Public Shared Sub getFileNameFromDialog(ByVal pTxt As TextBox, ByVal pDlg As OpenFileDialog)
            Try
                ' The text box changes only when the dialog is closed with OK; a cancelled dialog
                ' keeps the previous path.
                If pDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    pTxt.Text = pDlg.FileName
                End If
            Catch ex As Exception
                '例外握りつぶし
            End Try
        End Sub

        ''' <summary>
        ''' Start Update
        ''' </summary>
        Public Shared Sub BeginUpdate(ByVal pControl As Control)
            'BeginUpdateの処理を行う
            SendMessage(pControl.Handle, WM_SETREDRAW, frmUtil.Win32False, 0)
        End Sub
        ''' <summary>
        ''' End Update
        ''' </summary>
        Public Shared Sub EndUpdate(ByVal pControl As Control)
            'EndUpdateの処理を行う
            SendMessage(pControl.Handle, WM_SETREDRAW, frmUtil.Win32True, 0)
            ' WM_SETREDRAW with 1 turns painting back on after BeginUpdate sent it with 0, but it
            ' does not repaint, so Invalidate is needed to show what changed in between; each
            ' BeginUpdate needs a matching EndUpdate or the control stays unpainted.
            pControl.Invalidate()
        End Sub
    End Class
End Namespace
