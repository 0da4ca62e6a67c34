''' <summary>
''' A DataGridView whose Enter key moves the current cell in EnterDirection instead of the default
''' direction. At the grid's edge in that direction, CursorRoll decides what happens: NotRolling
''' leaves it to the normal arrow-key handling, NextLine moves to the next column or row, and
''' AllRolling can also wrap from the final cell back to the start. FixedCols and FixedRows give the
''' first column and row index that the cursor wraps to. Both key overrides handle Enter, and
''' vIsOperatingKey stops a single wrap from being processed twice. Data errors are tracked so that
''' Leave does not commit a failing edit.
''' </summary>
<ToolboxBitmap("E:\documents\90-tools\icons\VistaICO_Toolbar_Icons\ICO\Connected.ico")> _
Public Class lsDataGridView
    Inherits DataGridView

    Public Enum ENTER_DIRECTION
        Down = 1
        Right = 2
        Up = 3
        Left = 4
    End Enum
    Public Enum CURSOR_ROLL
        NotRolling = 0
        NextLine = 1
        AllRolling = 2
    End Enum

    ''' <summary>
    ''' 移動方向
    ''' </summary>
    Private vEnterDirection As ENTER_DIRECTION = ENTER_DIRECTION.Down

    ''' <summary>
    ''' 固定列
    ''' </summary>
    Private vFixedCols As Integer = 0

    ''' <summary>
    ''' 固定行
    ''' </summary>
    Private vFixedRows As Integer = 0

    ''' <summary>
    ''' カーソルの回転
    ''' </summary>
    Private vCursorRoll As CURSOR_ROLL = CURSOR_ROLL.NotRolling

    ''' <summary>
    ''' Set by RollingCell; the next call to either key override clears it and returns False without
    ''' moving, so the Enter that caused a wrap is not handled again by the other override.
    ''' </summary>
    Private vIsOperatingKey As Boolean = False
    ''' <summary>
    ''' Set by OnDataError and cleared at the start of each Enter in ProcessDialogKey, so it reports
    ''' errors raised while that Enter moved the cell.
    ''' </summary>
    Private vHasErroredCell As Boolean = False

#Region " プロパティ群 "
    Public Property EnterDirection() As ENTER_DIRECTION
        Get
            Return vEnterDirection
        End Get
        Set(ByVal value As ENTER_DIRECTION)
            vEnterDirection = value
        End Set
    End Property

    Public Property FixedCols() As Integer
        Get
            Return vFixedCols
        End Get
        Set(ByVal value As Integer)
            vFixedCols = value
        End Set
    End Property

    Public Property FixedRows() As Integer
        Get
            Return vFixedRows
        End Get
        Set(ByVal value As Integer)
            vFixedRows = value
        End Set
    End Property

    Public Property CursorRoll() As CURSOR_ROLL
        Get
            Return vCursorRoll
        End Get
        Set(ByVal value As CURSOR_ROLL)
            vCursorRoll = value
        End Set
    End Property
#End Region


    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If vIsOperatingKey Then
            vIsOperatingKey = False
            Return False
        End If
        ' keyData is masked to its key code, so Shift+Enter or Ctrl+Enter is handled like Enter.
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso Me.CurrentCell IsNot Nothing Then

            Dim vCol As Integer = Me.CurrentCell.ColumnIndex
            Dim vRow As Integer = Me.CurrentCell.RowIndex

            vHasErroredCell = False

            ' Wrapping happens only at the edge in the current direction and only with rolling
            ' enabled; every other case returns the result of the matching arrow-key handler.
            If isLastCell() AndAlso vCursorRoll <> CURSOR_ROLL.NotRolling Then
                RollingCell()
            Else
                Select Case vEnterDirection
                    Case ENTER_DIRECTION.Down
                        Return Me.ProcessDownKey(keyData)
                    Case ENTER_DIRECTION.Left
                        Return Me.ProcessLeftKey(keyData)
                    Case ENTER_DIRECTION.Right
                        Return Me.ProcessRightKey(keyData)
                    Case ENTER_DIRECTION.Up
                        Return Me.ProcessUpKey(keyData)
                End Select
            End If

            ' Reached only after RollingCell, because each direction case above returns. If
            ' leaving the old cell raised a data error, the cursor is put back on the cell that
            ' was current before Enter.
            If vHasErroredCell Then CurrentCell = Me(vCol, vRow)

        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function


    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        If vIsOperatingKey Then
            vIsOperatingKey = False
            Return False
        End If
        If e.KeyCode = Keys.Enter AndAlso Me.CurrentCell IsNot Nothing Then
            If isLastCell() AndAlso vCursorRoll <> CURSOR_ROLL.NotRolling Then
                RollingCell()
            Else
                Select Case vEnterDirection
                    Case ENTER_DIRECTION.Down
                        Return Me.ProcessDownKey(e.KeyCode)
                    Case ENTER_DIRECTION.Left
                        Return Me.ProcessLeftKey(e.KeyCode)
                    Case ENTER_DIRECTION.Right
                        Return Me.ProcessRightKey(e.KeyCode)
                    Case ENTER_DIRECTION.Up
                        Return Me.ProcessUpKey(e.KeyCode)
                End Select
            End If
        Else
            Return MyBase.ProcessDataGridViewKey(e)
        End If
    End Function

    Private Function isLastCell() As Boolean
        Select Case vEnterDirection
            Case ENTER_DIRECTION.Down
                ' Rows.Count includes the new-row line when users can add rows, so Down reaches
                ' its edge on that line. Left and Up treat FixedCols and FixedRows as their edge.
                Return Me.CurrentCell.RowIndex >= (Me.Rows.Count - 1)
            Case ENTER_DIRECTION.Left
                Return Me.CurrentCell.ColumnIndex <= Me.FixedCols
            Case ENTER_DIRECTION.Right
                Return Me.CurrentCell.ColumnIndex >= (Me.Columns.Count - 1)
            Case ENTER_DIRECTION.Up
                Return Me.CurrentCell.RowIndex <= Me.FixedRows
        End Select
    End Function

    ''' <summary>
    ''' Moves to the start of the next line in the direction of travel. For example, with Down, 5
    ''' columns and FixedRows = 1, Enter on the last row of column 2 moves to (3, 1). On the final
    ''' column, only AllRolling moves the cursor back to (FixedCols, FixedRows); NextLine leaves it
    ''' where it is.
    ''' </summary>
    Private Sub RollingCell()
        Select Case vEnterDirection
            Case ENTER_DIRECTION.Down
                If Me.CurrentCell.ColumnIndex >= Me.Columns.Count - 1 Then
                    If vCursorRoll = CURSOR_ROLL.AllRolling Then Me.CurrentCell = Me(vFixedCols, vFixedRows)
                Else
                    Me.CurrentCell = Me(Me.CurrentCell.ColumnIndex + 1, vFixedRows)
                End If
            Case ENTER_DIRECTION.Left
                If Me.CurrentCell.RowIndex >= Me.Rows.Count - 1 Then
                    If vCursorRoll = CURSOR_ROLL.AllRolling Then Me.CurrentCell = Me(Me.Columns.Count - 1, vFixedRows)
                Else
                    ' Travelling Left, the next line is the row below, entered at its last column.
                    Me.CurrentCell = Me(Me.Columns.Count - 1, Me.CurrentCell.RowIndex + 1)
                End If
            Case ENTER_DIRECTION.Right
                If Me.CurrentCell.RowIndex >= Me.Rows.Count - 1 Then
                    If vCursorRoll = CURSOR_ROLL.AllRolling Then Me.CurrentCell = Me(vFixedCols, vFixedRows)
                Else
                    Me.CurrentCell = Me(vFixedCols, Me.CurrentCell.RowIndex + 1)
                End If
            Case ENTER_DIRECTION.Up
                If Me.CurrentCell.ColumnIndex <= vFixedCols Then
                    If vCursorRoll = CURSOR_ROLL.AllRolling Then Me.CurrentCell = Me(Me.Columns.Count - 1, Me.Rows.Count - 1)
                Else
                    Me.CurrentCell = Me(Me.CurrentCell.ColumnIndex - 1, Me.Rows.Count - 1)
                End If
        End Select
        vIsOperatingKey = True
    End Sub

    Private Sub lsDataGridView_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' An edit that has already raised a data error is left uncommitted, so leaving the grid
        ' does not commit the bad value again.
        If (IsCurrentCellDirty AndAlso Not vHasErroredCell) Then
            Me.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
        vHasErroredCell = True
    End Sub
End Class
