Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.Menu


Public Class CMenu
    Inherits System.Windows.Forms.MenuItem
    Private m_font As Font


    Private m_ImageList As ImageList
    Private m_ImageIndex As Integer
    Public Sub New()


        Me.OwnerDraw = True
        m_ImageIndex = -1

        m_font = New Font(FontFamily.GenericSansSerif, 8)
        Me.MergeType = MenuMerge.Replace
    End Sub

    Public Property ImageList() As ImageList

        Get
            Return m_ImageList
        End Get
        Set(ByVal Value As ImageList)
            m_ImageList = Value
        End Set
    End Property
    Public Property ImageIndex() As Integer

        Get
            Return m_ImageIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndex = Value
        End Set
    End Property

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)

        MyBase.OnMeasureItem(e)
        ' True only for a menu-bar item with no ImageList, which is sized to the font rather than
        ' to an icon.
        Dim isTopLevel As Boolean = TypeOf Me.Parent Is MainMenu And Me.m_ImageList Is Nothing
        Dim itemWidth As Integer
        Dim sf As New StringFormat
        sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        With sf
            .SetTabStops(50, New Single() {0})
        End With

        If Me.Text = "-" Then
            ' A caption of "-" is a separator and gets a fixed 7-pixel height.
            e.ItemHeight = 7
        Else
            ' Other items are at least as tall as a small icon, plus 6 pixels of padding.
            If (SystemInformation.SmallIconSize.Height > m_font.Height) And (Not isTopLevel) Then
                e.ItemHeight = SystemInformation.SmallIconSize.Height + 6
            Else
                e.ItemHeight = m_font.Height + 6

            End If
        End If
        Dim s As SizeF = e.Graphics.MeasureString(AppendShortcut(), m_font)
        Dim nWidth As Integer
        nWidth = CInt(s.Width)
        itemWidth = nWidth + 5




        ' Dropdown items reserve an icon column's width, but menu-bar items do not.
        If Not (TypeOf Parent Is MainMenu) Then itemWidth += SystemInformation.SmallIconSize.Width
        e.ItemWidth = itemWidth
        sf.Dispose()

    End Sub


    Private Function AppendShortcut() As String
        Dim s As String = Me.Text
        If Me.ShowShortcut And (Me.Shortcut <> Shortcut.None) Then

            Dim k As Keys = Me.Shortcut
            ' The shortcut follows a tab, in parentheses, as the Keys converter names it.
            s += ControlChars.Tab + "(" + System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k) + ")"
        End If
        Return s
    End Function

End Class
