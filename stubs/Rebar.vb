' Stand-in for RebarDotNet (a wrapper of the Win32 ReBar control, which is not served anywhere and has no Win32 control under Mono): a plain control that lays out its bands' child controls in rows.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace RebarDotNet
    Public Class RebarWrapper
        Inherits Control
        Private Const GRIPPER As Integer = 9
        Private Const ROWHEIGHT As Integer = 29

        Public ReadOnly Bands As New List(Of BandWrapper)
        Public Property VariantHeight As Boolean

        ' A band starts a new row when it asks for one; the last band of a row takes the width
        ' left, the others their MinWidth.
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim X As Integer = 0
            Dim Y As Integer = 2
            For i As Integer = 0 To Bands.Count - 1
                Dim Band As BandWrapper = Bands(i)
                If i > 0 AndAlso Band.NewRow Then
                    X = 0
                    Y += ROWHEIGHT
                End If
                If Band.Child Is Nothing Then Continue For
                Dim Last As Boolean = i = Bands.Count - 1 OrElse Bands(i + 1).NewRow
                Dim W As Integer = Band.MinWidth
                If Last Then W = Math.Max(W, Width - X - GRIPPER - 2)
                Band.Child.SetBounds(X + GRIPPER, Y, W, Band.Child.Height)
                X += GRIPPER + W + 2
            Next
        End Sub

        Public Overrides Sub Refresh()
            PerformLayout()
            MyBase.Refresh()
        End Sub
    End Class

    Public Class BandWrapper
        Inherits Component
        Public Property Child As Control
        Public Property Header As Integer
        Public Property Integral As Integer
        Public Property MaxHeight As Integer
        Public Property MinHeight As Integer
        Public Property MinWidth As Integer
        Public Property ShowCaption As Boolean = True
        Public Property NewRow As Boolean
    End Class
End Namespace
