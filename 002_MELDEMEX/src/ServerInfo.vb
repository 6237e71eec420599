' Shows the parent scheduler's remote server description and resume support in two text boxes that
' ignore typing.
Imports System.Windows.Forms

Public Class ServerInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set this before the form loads, or the load handler's exception is swallowed and both boxes
    ''' stay empty.
    ''' </summary>
    Public m_Parent As FrmScheduler

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ServerInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.TxtServer.Text = m_Parent.LvRemote.GetServerDescription()
            Me.TxtResume.Text = Format(m_Parent.LvRemote.IsResumeSupported(), "YES/NO")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Marking each keypress handled blocks typed input in both boxes.
    ''' </summary>
    Private Sub TxtServer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtServer.KeyPress, TxtResume.KeyPress
        e.Handled = True
    End Sub

End Class
