''' <summary>
''' lsListView under the names focus's forms give it (lsListViewZweite.lsListViewZweite,
''' lsListViewDritte.lsListViewDritte).
''' </summary>
Public Class lsListViewZweite
    Inherits lsListView
End Class

Public Class lsListViewDritte
    Inherits lsListView
End Class
