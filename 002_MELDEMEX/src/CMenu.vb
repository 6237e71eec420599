' Owner-draws a menu item with its own 8-point sans-serif font, an optional icon or check-mark
' column and a right-aligned shortcut. Setting OwnerDraw makes Windows Forms call OnMeasureItem to
' size the item and then OnDrawItem to paint it. Both build the caption through AppendShortcut,
' which joins text and shortcut with a tab. Items whose parent is a MainMenu (the menu bar) get no
' icon column, so width, height and text offset all depend on the parent type. A caption of "-" is
' handled as a separator in both passes.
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
        ' -1 means no image until ImageIndex is set.
        m_ImageIndex = -1

        ' One font per item, used for both measuring and drawing so the sizes match.
        m_font = New Font(FontFamily.GenericSansSerif, 8)
        ' When menus merge, this item replaces one of the same merge order.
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
            ' Not checked here; OnDrawItem skips the icon when the index is outside the list.
            m_ImageIndex = Value
        End Set
    End Property

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)

        MyBase.OnMeasureItem(e)
        ' Only menu-bar items without an image list count as top level, which keeps them at text
        ' height.
        Dim isTopLevel As Boolean = TypeOf Me.Parent Is MainMenu And Me.m_ImageList Is Nothing
        Dim itemWidth As Integer
        Dim sf As New StringFormat
        sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        With sf
            .SetTabStops(50, New Single() {0})
        End With

        If Me.Text = "-" Then
            ' Seven pixels tall; OnDrawItem puts the line at Top+3, the middle.
            e.ItemHeight = 7
        Else
            ' Example: a 16-pixel small icon and a 13-pixel font give 22 px, room for the icon; a
            ' top-level item gets 19 px.
            If (SystemInformation.SmallIconSize.Height > m_font.Height) And (Not isTopLevel) Then
                e.ItemHeight = SystemInformation.SmallIconSize.Height + 6
            Else
                e.ItemHeight = m_font.Height + 6

            End If
        End If
        Dim s As SizeF = e.Graphics.MeasureString(AppendShortcut(), m_font)
        ' Measures the caption with its tab and shortcut, plus 5 px of padding.
        itemWidth = CInt(s.Width) + 5




        ' Reserves the same icon column that OnDrawItem skips before the text.
        If Not (TypeOf Parent Is MainMenu) Then itemWidth += SystemInformation.SmallIconSize.Width
        e.ItemWidth = itemWidth
        sf.Dispose()

    End Sub


    ' Draws what OnMeasureItem sized: the icon column (not on the menu bar), then the text with
    ' its shortcut; a "-" caption is a separator line.
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        ' Tests the Selected bit, since State can hold several flags.
        Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        e.Graphics.FillRectangle(IIf(selected, SystemBrushes.Highlight, SystemBrushes.Menu), e.Bounds)
        If Me.Text = "-" Then
            e.Graphics.DrawLine(SystemPens.ControlDark, e.Bounds.Left + 2, e.Bounds.Top + 3, e.Bounds.Right - 2, e.Bounds.Top + 3)
            Return
        End If
        Dim textLeft As Integer = e.Bounds.Left + 2
        If Not (TypeOf Parent Is MainMenu) Then
            ' Centres a 16x16 box vertically, e.g. a 22-pixel item puts it 3 px down.
            Dim icon As New Rectangle(textLeft, e.Bounds.Top + (e.Bounds.Height - 16) \ 2, 16, 16)
            ' An image takes priority; with no valid image, a checked item shows a check mark,
            ' otherwise the column stays empty.
            If Not m_ImageList Is Nothing AndAlso m_ImageIndex >= 0 AndAlso m_ImageIndex < m_ImageList.Images.Count Then
                e.Graphics.DrawImage(m_ImageList.Images(m_ImageIndex), icon)
            ElseIf Me.Checked Then
                ControlPaint.DrawMenuGlyph(e.Graphics, icon, MenuGlyph.Checkmark)
            End If
            textLeft += SystemInformation.SmallIconSize.Width
        End If
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)
        sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        sf.LineAlignment = StringAlignment.Center
        Dim textColor As Color = SystemColors.MenuText
        ' Disabled grey wins over the selection colour.
        If Not Me.Enabled Then
            textColor = SystemColors.GrayText
        ElseIf selected Then
            textColor = SystemColors.HighlightText
        End If
        ' The shortcut, after the tab, is drawn at the right edge.
        Dim parts() As String = AppendShortcut().Split(ControlChars.Tab)
        ' The rectangle runs to 2 px from the right edge, where the Far-aligned shortcut ends.
        Dim textRect As RectangleF = RectangleF.FromLTRB(textLeft, e.Bounds.Top, e.Bounds.Right - 2, e.Bounds.Bottom)
        Using brush As New SolidBrush(textColor)
            e.Graphics.DrawString(parts(0), m_font, brush, textRect, sf)
            ' A second part exists only when the caption has a tab, which AppendShortcut adds.
            If parts.Length > 1 Then
                sf.Alignment = StringAlignment.Far
                e.Graphics.DrawString(parts(1), m_font, brush, textRect, sf)
            End If
        End Using
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Example: Text "Save" with shortcut CtrlS gives "Save", a tab, then the key name in
    ''' parentheses as the Keys type converter writes it.
    ''' </summary>
    Private Function AppendShortcut() As String
        Dim s As String = Me.Text
        ' Both conditions are needed; otherwise the plain text is returned.
        If Me.ShowShortcut And (Me.Shortcut <> Shortcut.None) Then

            Dim k As Keys = Me.Shortcut
            s += ControlChars.Tab + "(" + System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k) + ")"
        End If
        Return s
    End Function

End Class
