''' <summary>
''' コードと名称の組（生徒種別・進度などのマスタ行）。コンボボックスの Tag に並べて持つ。
''' </summary>
Public Class clsCodeName
    Public Property Code As Integer = 0
    Public Property Name As String = String.Empty
End Class

''' <summary>
''' 番号を Tag に持つ項目（divisionItem の問題番号の一覧）。
''' </summary>
Public Class clsCodeNameL
    Public Property Tag As Object = Nothing
End Class
