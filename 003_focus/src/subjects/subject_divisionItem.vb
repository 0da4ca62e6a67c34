' Extends subjectItem with a list of division items and supplies queries that build such lists
' from m_division for one subject. getDivisionData is an instance shortcut that calls
' getDivisinDataBySubject with this object's subject code; it returns the list rather than storing
' it in Divisions. getDivisinDataByStateSubject can also narrow by school level, and it first
' counts the matching rows in a separate query so it can decide whether to add an "all" entry.
' Both shared methods can put a made-up "すべて" item with division code -2 at the head of the list.
Imports focus.modDB

Namespace subjects
Public Class subject_divisionItem
    Inherits subjectItem
    ''' <summary>
    ''' Starts as Nothing, and no method in this class fills it, so it holds only what a caller
    ''' assigns.
    ''' </summary>
    Private vDivisions As ArrayList                         '分野一覧

    '分野一覧
    Public Property Divisions() As ArrayList
        Get
            Return vDivisions
        End Get
        Set(ByVal value As ArrayList)
            vDivisions = value
        End Set
    End Property

    ''' <summary>
    ''' The parameterless subjectItem constructor runs first; this only sets the division list to
    ''' Nothing.
    ''' </summary>
    Sub New()
        vDivisions = Nothing
    End Sub

    '============================================================
    '[概  要]分野情報の取得
    '[説  明]分野情報を取得する
    '[備  考]
    '============================================================
    Public Function getDivisionData(ByVal pConn As OleDb.OleDbConnection) As ArrayList
        Try
            ' Passes pAllowAll as False, so the returned list never starts with the すべて item, and
            ' it is handed back without being kept in Divisions.
            Return subject_divisionItem.getDivisinDataBySubject(pConn, vSubjectCode, False)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '============================================================
    '[概  要]分野一覧の取得
    '[説  明]該当教科の分野情報一覧を取得する。
    '[備  考]
    '============================================================
    Public Shared Function getDivisinDataBySubject(ByVal pConn As OleDb.OleDbConnection, _
                                                   ByVal pSubjectCode As Integer, _
                                                   Optional ByVal pAllowAll As Boolean = False) As ArrayList
        Dim cm As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim rtn As ArrayList = Nothing

        Try
            cm = pConn.CreateCommand()
            ' Divisions come back in show_seq order; the すべて item, when added, sits ahead of them
            ' at index 0.
            cm.CommandText = "SELECT * FROM m_division WHERE subject_code = @p_subject_code ORDER BY show_seq "
            cm = setDbParameter(cm, "p_subject", pSubjectCode)

            dr = cm.ExecuteReader()

            rtn = New ArrayList

            ' With pAllowAll True the list always starts with the すべて item, even when the subject
            ' has no divisions, which gives a list of one; both its SubjectCode and DivisionCode
            ' are -2 here.
            If (pAllowAll = True) Then
                Dim tmpData As New divisionItem
                tmpData.SubjectCode = -2
                tmpData.DivisionCode = -2
                tmpData.Name = "すべて"

                rtn.Add(tmpData)
            End If

            Do While (dr.Read())
                Dim tmpData As New divisionItem
                tmpData.SubjectCode = pSubjectCode
                tmpData.DivisionCode = getDataFromDataReader(dr, "division_code", False, 0)
                tmpData.Name = getDataFromDataReader(dr, "division_name", False, String.Empty)
                tmpData.DivisionDescription = getDataFromDataReader(dr, "description", True, String.Empty)
                tmpData.ShowSeq = getDataFromDataReader(dr, "show_seq", False, 0)
                tmpData.IsShow = getDataFromDataReader(dr, "is_show", False, True)

                rtn.Add(tmpData)
            Loop

            Return rtn

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   247, _
                                   False, _
                                   "分野データの取得中にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(dr, cm, Nothing)
        End Try
    End Function

    '============================================================
    '[概  要]分野一覧の取得
    '[説  明]該当教科の分野情報一覧を取得する。
    '[備  考]
    '============================================================
    Public Shared Function getDivisinDataByStateSubject(ByVal pConn As OleDb.OleDbConnection, _
                                                        ByVal pSubjectCode As Integer, _
                                                        Optional ByVal pSchLvlcode As Integer = -1, _
                                                        Optional ByVal pAllowAll As Boolean = False) As ArrayList
        Dim cm As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim rtn As ArrayList = Nothing
        ' cnt stays 0 if the count query returns no row, which keeps the すべて item out of the list.
        Dim cnt As Integer = 0

        Try
            cm = pConn.CreateCommand()
            cm.CommandText = "SELECT COUNT(*) AS cnt FROM m_division WHERE subject_code = @p_subject_code "
            cm = setDbParameter(cm, "p_subject", pSubjectCode)

            ' The default pSchLvlcode of -1, or any negative value, leaves school level
            ' unfiltered; 0 or more adds the same condition to both queries, so the count and the
            ' list cover the same rows.
            If (pSchLvlcode >= 0) Then
                cm.CommandText += " AND sch_level_code = @p_sch_level_code "
                cm = setDbParameter(cm, "p_sch_level_code", pSchLvlcode)
            End If

            dr = cm.ExecuteReader()

            If (dr.Read()) Then
                cnt = getDataFromDataReader(dr, "cnt", True, 0)
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   247, _
                                   False, _
                                   "分野データの取得中にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' The count query's reader and command are released here, before cm and dr are reused
            ' for the list query; if the count query fails, the exception leaves the method and
            ' the list query never runs.
            DestroyDB(dr, cm, Nothing)
        End Try

        Try
            cm = pConn.CreateCommand()
            cm.CommandText = "SELECT * FROM m_division WHERE subject_code = @p_subject_code "
            cm = setDbParameter(cm, "p_subject", pSubjectCode)

            If (pSchLvlcode >= 0) Then
                cm.CommandText += " AND sch_level_code = @p_sch_level_code "
                cm = setDbParameter(cm, "p_sch_level_code", pSchLvlcode)
            End If

            ' The base text and the optional filter both end in a space, so ORDER BY joins
            ' correctly with or without the school level condition.
            cm.CommandText += "ORDER BY show_seq "
            dr = cm.ExecuteReader()

            rtn = New ArrayList

            If (pAllowAll = True) Then
                ' The すべて item is added only when more than one division matches: with cnt 3 the
                ' list has 4 entries starting with すべて, and with cnt 1 it holds just the one
                ' division. Unlike getDivisinDataBySubject, this item keeps the real SubjectCode;
                ' only DivisionCode is -2.
                If (cnt > 1) Then
                    Dim tmpData As New divisionItem
                    tmpData.SubjectCode = pSubjectCode
                    tmpData.DivisionCode = -2
                    tmpData.Name = "すべて"

                    rtn.Add(tmpData)
                End If
            End If

            Do While (dr.Read())
                Dim tmpData As New divisionItem
                tmpData.SubjectCode = pSubjectCode
                tmpData.DivisionCode = getDataFromDataReader(dr, "division_code", False, 0)
                tmpData.Name = getDataFromDataReader(dr, "division_name", False, String.Empty)
                tmpData.DivisionDescription = getDataFromDataReader(dr, "description", True, String.Empty)
                tmpData.ShowSeq = getDataFromDataReader(dr, "show_seq", False, 0)
                tmpData.IsShow = getDataFromDataReader(dr, "is_show", False, True)

                rtn.Add(tmpData)
            Loop

            ' When no division matches, this returns an empty list, not Nothing.
            Return rtn

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   247, _
                                   False, _
                                   "分野データの取得中にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(dr, cm, Nothing)
        End Try
    End Function

End Class
End Namespace
