' Sorts list view rows by a student's school level and kana name, by the number that leads a
' column's text, by a template file's write time or by print history fields, and saves and
' restores each row's selection and check marks. Compare asks the base comparer first and handles
' the mode itself only when the base returns -2. Print history modes fall through to
' specialCompare. ListViewStatus records rows by index: the one-argument getSelectedInfo captures
' their state and the four-argument overload writes it back.
Namespace forms
Public Class ListViewItemComparer
    Inherits lsListViewZweite.ListViewItemComparer

    Public Overrides Function Compare(ByVal x As Object, ByVal y As Object) As Integer

        Dim ret As Integer = 0
        ' Any base result other than -2 is returned at once, so it skips the order handling below.
        ret = MyBase.Compare(x, y)
        If ret <> -2 Then
            Return ret
        End If

        Dim diff As Long = 0
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)

        Select Case _mode

            Case ComparerMode.SCHLVL_NAME_STU
                Dim pX As focus.students.studentItem = CType(itemX.Tag, focus.students.studentItem)
                Dim pY As focus.students.studentItem = CType(itemY.Tag, focus.students.studentItem)
                ' The key is a two-digit school code, a two-digit level, then the kana last and
                ' first names. For example, code 1 and level 3 give "0103", so padding keeps level
                ' 3 before level 12 in a text comparison.
                Dim sX As String = CInt(pX.SchoolLevel.SchCode).ToString("00") & pX.SchoolLevel.Level.ToString("00") & pX.LnameKana & " " & pX.FnameKana
                Dim sY As String = CInt(pY.SchoolLevel.SchCode).ToString("00") & pY.SchoolLevel.Level.ToString("00") & pY.LnameKana & " " & pY.FnameKana
                diff = String.Compare(sX, sY)
            Case ComparerMode.SchoolLevel
                Dim pX As focus.students.studentItem = CType(itemX.Tag, focus.students.studentItem)
                Dim pY As focus.students.studentItem = CType(itemY.Tag, focus.students.studentItem)
                diff = String.Compare(CInt(pX.SchoolLevel.SchCode).ToString("00") & pX.SchoolLevel.Level.ToString("00"), _
                                      CInt(pY.SchoolLevel.SchCode).ToString("00") & pY.SchoolLevel.Level.ToString("00"))
            Case ComparerMode.NumberText
                ' The number the text begins with first ("2組" before "10組"), then the text.
                Dim tX As String = itemX.SubItems(_column).Text
                Dim tY As String = itemY.SubItems(_column).Text
                ' Val reads only the leading number and yields 0 when there is none, so rows
                ' without a number come first in ascending order.
                diff = Val(tX).CompareTo(Val(tY))
                If diff = 0 Then diff = String.Compare(tX, tY)
            Case ComparerMode.NAME
                Dim nameX As students.studentItem = CType(itemX.Tag, focus.students.studentItem)
                Dim nameY As students.studentItem = CType(itemY.Tag, focus.students.studentItem)
                diff = String.Compare(nameX.LnameKana & " " & nameX.FnameKana, nameY.LnameKana & " " & nameY.FnameKana)
            Case ComparerMode.TEMPLATEFILE_DATE_TIME
                diff = Date.Compare(CType(itemX.Tag, System.IO.FileInfo).LastWriteTime, CType(itemY.Tag, System.IO.FileInfo).LastWriteTime)

            Case Else

                ' specialCompare returns -2 for a mode it does not know, and the clamp below turns
                ' that into -1, or into 1 when the order is descending.
                diff = specialCompare(_mode, x, y)
        End Select

        ' Descending order flips the sign, and SortOrder.None makes every pair compare equal.
        If _order = SortOrder.Descending Then
            diff = -diff
        Else
            If _order = SortOrder.None Then
                diff = 0
            End If
        End If

        ' diff holds raw results from Date.Compare, Double.CompareTo or String.Compare, so only
        ' its sign is kept and the result is always -1, 0 or 1.
        If diff > 0 Then
            Compare = 1
        ElseIf diff < 0 Then
            Compare = -1
        Else
            Compare = 0
        End If

        Return Compare

    End Function

    Public Overrides Function specialCompare(ByVal mode As ComparerMode, ByVal x As Object, ByVal y As Object) As Integer
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)

        ' The switch reads the _mode field, not the mode argument.
        Select Case _mode

            Case ComparerMode.MODE_PRINT_DATE
                Dim hX As prints.historyItem = CType(itemX.Tag, prints.historyItem)
                Dim hY As prints.historyItem = CType(itemY.Tag, prints.historyItem)
                Return Date.Compare(hX.PrintDate, hY.PrintDate)

            Case ComparerMode.MODE_PRINT_TARGET_SCHLVL
                Dim hX As prints.historyItem = CType(itemX.Tag, prints.historyItem)
                Dim hY As prints.historyItem = CType(itemY.Tag, prints.historyItem)
                Dim keyX As String = String.Empty
                Dim keyY As String = String.Empty

                ' A missing history item or target school level counts as an empty key, so such
                ' rows sort first in ascending order.
                If Not hX Is Nothing AndAlso Not hX.TargetSchLvl Is Nothing Then
                    keyX = hX.TargetSchLvl.Key
                End If
                If Not hY Is Nothing AndAlso Not hY.TargetSchLvl Is Nothing Then
                    keyY = hY.TargetSchLvl.Key
                End If

                Return String.Compare(keyX, keyY)

            Case ComparerMode.MODE_PRINT_SUBJDIVSCTQ
                Dim hX As prints.historyItem = CType(itemX.Tag, prints.historyItem)
                Dim hY As prints.historyItem = CType(itemY.Tag, prints.historyItem)
                ' Subject, school level key, division, three-digit section, question and step
                ' level are joined in that order, so each field only breaks ties left by the
                ' fields before it.
                Dim keyX As String = hX.SubjectCode.ToString("00") & hX.SchLvl.Key & hX.DivisionCode.ToString("00") & hX.SectionCode.ToString("000") & hX.QuestionCode.ToString("00") & hX.StepLevel.ToString("00")
                Dim keyY As String = hY.SubjectCode.ToString("00") & hY.SchLvl.Key & hY.DivisionCode.ToString("00") & hY.SectionCode.ToString("000") & hY.QuestionCode.ToString("00") & hY.StepLevel.ToString("00")
                Return String.Compare(keyX, keyY)

            Case Else
                Return -2
        End Select


    End Function

End Class

''' <summary>
''' Holds one row's position, selection flag and check flag.
''' </summary>
Public Class ListViewStatus

    Private vIndex As Integer = 0
    Private vIsSelected As Boolean = False
    Private vIsChecked As Boolean = False

    Public Sub New()
    End Sub


    Public Property Index() As Integer
        Get
            Return vIndex
        End Get
        Set(ByVal value As Integer)
            vIndex = value
        End Set
    End Property


    Public Property IsSelected() As Boolean
        Get
            Return vIsSelected
        End Get
        Set(ByVal value As Boolean)
            vIsSelected = value
        End Set
    End Property


    Public Property IsChecked() As Boolean
        Get
            Return vIsChecked
        End Get
        Set(ByVal value As Boolean)
            vIsChecked = value
        End Set
    End Property

    ''' <summary>
    ''' Makes one entry per item, in the list's current item order.
    ''' </summary>
    Public Shared Function getSelectedInfo(pList As ListView) As ArrayList

        Dim ret As ArrayList = Nothing

        Try
            ret = New ArrayList

            For Each item As ListViewItem In pList.Items
                Dim s As ListViewStatus = New ListViewStatus

                s.Index = item.Index
                s.IsSelected = item.Selected
                s.IsChecked = item.Checked

                ret.Add(s)
            Next

            Return ret

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes saved state back onto the rows at the same index. The return value is the same
    ''' ListView that was passed in.
    ''' </summary>
    Public Shared Function getSelectedInfo(pList As ListView, pArray As ArrayList, pIsResumeSelection As Boolean, pIsResumeCheck As Boolean) As ListView

        Try
            ' EndUpdate in the Finally block always pairs with this call, so redrawing resumes
            ' even when an exception is rethrown.
            pList.BeginUpdate()

            For Each listInfo As ListViewStatus In pArray
                ' Entries whose index is past the last item are skipped, which lets a snapshot be
                ' applied to a list that has become shorter.
                If listInfo.Index <= pList.Items.Count - 1 Then
                    ' Each flag is written only when its resume switch is set and the value
                    ' differs, which avoids extra selection or check events.
                    If pIsResumeSelection AndAlso pList.Items(listInfo.Index).Selected <> listInfo.IsSelected Then
                        pList.Items(listInfo.Index).Selected = listInfo.IsSelected
                    End If
                    If pIsResumeCheck AndAlso pList.Items(listInfo.Index).Checked <> listInfo.IsChecked Then
                        pList.Items(listInfo.Index).Checked = listInfo.IsChecked
                    End If
                End If
            Next

            Return pList

        Catch ex As Exception
            Throw ex
        Finally
            pList.EndUpdate()
        End Try


    End Function

End Class
End Namespace
