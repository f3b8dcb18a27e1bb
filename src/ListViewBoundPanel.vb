''' <summary>
''' Overlays a panel on one cell of a list view row. Bound sets the panel's top, height, left and
''' width from the owner item's bounds and the column widths, and hides the panel while the row's
''' top lies within the header band.
''' </summary>
Public Class ListViewBoundPanel
    Private _OwnerListItem As ListViewItem

    Private _CollumnNumber As Integer

    ''' <summary>
    ''' Height of the header band in pixels; the default is 18.
    ''' </summary>
    Private _CollumnHeight As Integer = 18

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub

    Public Property OwnerListItem() As ListViewItem
        Get
            Return Me._OwnerListItem
        End Get
        Set(ByVal Value As ListViewItem)
            _OwnerListItem = Value
        End Set
    End Property

    Public Property CollumnNumber() As Integer
        Get
            Return Me._CollumnNumber
        End Get
        Set(ByVal Value As Integer)
            _CollumnNumber = Value
        End Set
    End Property

    Public Sub Bound(ByVal Owner As ListView)
        ' Any failing line is skipped, so if no item is set, the panel keeps its previous
        ' placement.
        On Error Resume Next
        Dim Left As Integer = 0
        Dim i As Integer

        Me.Top = _OwnerListItem.Bounds.Top
        Me.Height = _OwnerListItem.Bounds.Height

        ' With the default 18, a row whose top is 10 sits under the header, so the panel is
        ' hidden.
        If Me.Top < _CollumnHeight Then
            Me.Visible = False
        Else
            Me.Visible = True
        End If

        ' The columns' widths, shifted by the row's own left edge, which is negative when the
        ' list is scrolled to the right.
        For i = 0 To _CollumnNumber - 1
            Left = Left + Owner.Columns(i).Width
        Next
        Me.Left = Left + _OwnerListItem.Bounds.Left
        ' After the loop, i equals CollumnNumber, so this is the cell's own column width; for
        ' column 2 with earlier widths 50 and 60, Left starts at 110.
        Me.Width = Owner.Columns(i).Width
        Me.Update()
    End Sub

    Public Property CollumnHeight() As Integer
        Get
            Return _CollumnHeight
        End Get
        Set(ByVal Value As Integer)
            _CollumnHeight = Value
        End Set
    End Property
End Class
