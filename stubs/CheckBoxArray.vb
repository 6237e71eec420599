' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray (the VB6 compatibility library, absent from Mono): check boxes by index, one CheckStateChanged event for all of them.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class CheckBoxArray
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly m_Boxes As New Dictionary(Of Short, CheckBox)
        Private ReadOnly m_States As New Dictionary(Of CheckBox, CheckState)

        ' The sender is the check box whose state changed.
        Public Event CheckStateChanged As EventHandler

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As CheckBox
            Get
                Return m_Boxes(Index)
            End Get
        End Property

        Public Sub SetIndex(ByVal Box As CheckBox, ByVal Index As Short)
            m_Boxes(Index) = Box
            m_States(Box) = Box.CheckState
            AddHandler Box.CheckStateChanged, AddressOf OnBoxChanged
            AddHandler Box.CheckedChanged, AddressOf OnBoxChanged
        End Sub

        ' Mono's CheckBox raises only CheckedChanged when Checked is set, so both events are
        ' watched and each change of state is passed on once.
        Private Sub OnBoxChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim Box As CheckBox = CType(sender, CheckBox)
            If m_States(Box) = Box.CheckState Then Return
            m_States(Box) = Box.CheckState
            RaiseEvent CheckStateChanged(sender, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
