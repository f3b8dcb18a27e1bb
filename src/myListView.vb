' Extends the ListView so forms can react when the list scrolls or repaints, by watching raw
' window messages and raising the Scroll or pPaint event.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms


''' <summary>
''' ListView which raises events when it is scrolled or painted.
''' </summary>
Public Class myListView
    Inherits ListView


    Private Const SBM_SETSCROLLINFO As Integer = 233
    Private Const WM_HSCROLL As Integer = 277
    Private Const WM_VSCROLL As Integer = 276
    Private Const WM_PAINT As Integer = 15

    ' Declarations
    Public Event Scroll(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pPaint(ByVal sender As Object, ByVal e As System.EventArgs)

    Protected Sub OnScroll()
        RaiseEvent Scroll(Me, System.EventArgs.Empty)
    End Sub

    Protected Sub OnPaintEv()
        RaiseEvent pPaint(Me, System.EventArgs.Empty)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first, so subscribers see the list already scrolled or painted;
        ' either scroll message or a scroll-info update raises Scroll.
        MyBase.WndProc(m)

        If m.Msg = WM_HSCROLL Or m.Msg = WM_VSCROLL Or m.Msg = SBM_SETSCROLLINFO Then
            OnScroll()
        End If

        If m.Msg = WM_PAINT Then
            OnPaintEv()

        End If
    End Sub

End Class
