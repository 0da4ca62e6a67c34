''' <summary>
''' Holds one row colour scheme, with foreground and background for the normal and the selected
''' state. lsListView.setLineColor matches each row's current ForeColor against these schemes.
''' registColorData appends schemes to the ArrayList that lsListView.ColorLineData takes. Each
''' colour defaults to the system control text or control colour.
''' </summary>
Public Class colorLineItem

    Private vForeColor As Color = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
    Private vBackColor As Color = System.Drawing.Color.FromKnownColor(KnownColor.Control)
    Private vSelectedForeColor As Color = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
    Private vSelectedBackColor As Color = System.Drawing.Color.FromKnownColor(KnownColor.Control)

    Public Property ForeColor() As Color
        Get
            Return Me.vForeColor
        End Get
        Set(ByVal value As Color)
            Me.vForeColor = value
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return Me.vBackColor
        End Get
        Set(ByVal value As Color)
            Me.vBackColor = value
        End Set
    End Property

    Public Property SelectedForeColor() As Color
        Get
            Return Me.vSelectedForeColor
        End Get
        Set(ByVal value As Color)
            Me.vSelectedForeColor = value
        End Set
    End Property

    Public Property SelectedBackColor() As Color
        Get
            Return Me.vSelectedBackColor
        End Get
        Set(ByVal value As Color)
            Me.vSelectedBackColor = value
        End Set
    End Property

    Public Sub New(ByVal pForeColor As Color, ByVal pBackColor As Color, _
                   ByVal pSelectedForeColor As Color, ByVal pSelectedBackColor As Color)

        Me.vForeColor = pForeColor
        Me.vBackColor = pBackColor
        Me.vSelectedForeColor = pSelectedForeColor
        Me.vSelectedBackColor = pSelectedBackColor
    End Sub

    ''' <summary>
    ''' A new list is created when Nothing is passed, so callers must keep the returned list rather
    ''' than their argument. The item is appended even if it is Nothing or already present.
    ''' </summary>
    Public Shared Function registColorData(ByVal pItems As ArrayList, ByVal pItem As colorLineItem) As ArrayList

        Try

            If pItems Is Nothing Then
                pItems = New ArrayList
            End If

            pItems.Add(pItem)

            Return pItems

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
