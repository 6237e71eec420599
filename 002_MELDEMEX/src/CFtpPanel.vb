''' <summary>
''' Paints a status row straight onto the panel surface through CreateGraphics: a 16x16 image at
''' (4,4), an optional sunken progress bar starting at x=28, and wrapped text beside the image. Each
''' setter repaints only its own part at once, while OnPaint redraws every part so the drawing
''' survives a repaint. The ShowProgress flag is the shared state: it decides whether the bar is
''' framed or blanked, and whether DrawText places the text at y=1 or below the bar at y=13, which
''' in turn sets the panel height.
''' </summary>
Public Class CFtpPanel
    Inherits Panel

    Private m_Image As Image
    Private m_BlnShowProgress As Boolean
    Private m_IntProgressValue As Integer
    Private m_ProgressColor As Brush

    Public Sub New()
        ' Every part's geometry depends on Width, so a resize must repaint everything through
        ' OnPaint.
        ResizeRedraw = True
        m_ProgressColor = Brushes.Blue
    End Sub
    Public Property ShowProgress() As Boolean
        Get
            Return m_BlnShowProgress
        End Get
        Set(ByVal Value As Boolean)
            ' Toggling resets the value, so a newly shown bar starts empty; the text moves only on
            ' the next DrawText call.
            m_IntProgressValue = 0
            m_BlnShowProgress = Value
            DrawProgressBar()
        End Set
    End Property

    Public Property ProgressColor() As Brush
        Get
            Return m_ProgressColor
        End Get
        Set(ByVal Value As Brush)
            ' No redraw here; the new brush shows on the next ProgressValue set or paint.
            m_ProgressColor = Value

        End Set
    End Property

    Public Property ProgressValue() As Integer
        Get
            Return m_IntProgressValue
        End Get
        Set(ByVal Value As Integer)
            ' Read as a percentage of the inner bar width, see SetProgressWidth.
            m_IntProgressValue = Value
            SetProgressWidth()
        End Set
    End Property

    Public WriteOnly Property SetImage() As Image
        Set(ByVal Value As Image)
            ' A Nothing image is stored but DrawImage then paints nothing.
            m_Image = Value
            DrawImage()
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        ' Redrawing the text can also change Height, see DrawText.
        DrawText()
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If m_BlnShowProgress Then DrawProgressBar()
        DrawImage()
        DrawText()
    End Sub

    Private Sub DrawImage()

        Dim g As Graphics = Me.CreateGraphics()

        If Not m_Image Is Nothing Then
            ' Clearing first keeps transparent pixels from blending with an earlier icon.
            g.FillRectangle(SystemBrushes.Control, 4, 4, 16, 16)
            g.DrawImage(m_Image, 4, 4, 16, 16)
        End If

        g.Dispose()

    End Sub

    Private Sub DrawProgressBar()
        Try


            Dim g As Graphics = Me.CreateGraphics()
            If m_BlnShowProgress = False Then
                ' Blanks the whole 10-pixel bar area, frame included.
                g.FillRectangle(SystemBrushes.Control, 28, 2, Me.Width - 34, 10)
            Else
                'Draw the bodge
                g.DrawRectangle(Pens.White, 28, 2, Me.Width - 34, 10)
                ' Four nested rectangles, each one pixel further in, give the bar a sunken frame.
                g.DrawRectangle(Pens.Gray, 28, 2, Me.Width - 35, 9)
                g.DrawRectangle(Pens.LightGray, 29, 3, Me.Width - 36, 8)
                g.DrawRectangle(Pens.Black, 29, 3, Me.Width - 37, 7)

                SetProgressWidth()

            End If
            g.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetProgressWidth()
        Try
            Dim g As Graphics = Me.CreateGraphics()
            If Not m_BlnShowProgress Then ' Hide The progress bar
                g.FillRectangle(SystemBrushes.Control, 30, 4, Me.Width - 37, 7)
            Else
                ' Example: Width 237 gives an inner width of 200; value 25 fills 50 px with the
                ' bar colour and the remaining 150 px white.
                Dim IntWidth As Integer = CInt(((Me.Width - 37) * m_IntProgressValue) / 100)
                g.FillRectangle(m_ProgressColor, 30, 4, IntWidth, 7)
                g.FillRectangle(Brushes.White, IntWidth + 30, 4, Me.Width - 37 - IntWidth, 7)
            End If
            g.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DrawText()
        Try
            Dim WidthText As Integer = Me.Width - 32
            ' A panel 32 px wide or narrower, or empty text, draws nothing and keeps its height.
            If WidthText <= 0 Or Text = "" Then Exit Sub
            Dim g As Graphics = Me.CreateGraphics()

            ' Measuring with a width limit yields the wrapped, multi-line height.
            Dim szTextBounds As SizeF = g.MeasureString(Text, Font, WidthText)
            Dim rect As RectangleF
            If Not m_BlnShowProgress Then
                ' Example: a text height of 26 gives a height of 34 without the bar, or 46 with
                ' it, since the text then sits below the bar.
                Me.Height = CInt(szTextBounds.Height + 8)
                rect = New RectangleF(28, 1, WidthText, szTextBounds.Height)
            Else
                Me.Height = CInt(szTextBounds.Height + 20)
                rect = New RectangleF(28, 13, WidthText, szTextBounds.Height)
            End If
            g.FillRectangle(SystemBrushes.Control, rect)


            g.DrawString(Me.Text, Me.Font, SystemBrushes.WindowText, rect)
            ' draw bottom line
            g.DrawLine(Pens.Black, 0, Me.Height - 2, Me.Width, Me.Height - 2)
            ' A black line above a white one forms an etched edge at the bottom of the height just
            ' set.
            g.DrawLine(Pens.White, 0, Me.Height - 1, Me.Width, Me.Height - 1)
            g.Dispose()
        Catch ex As Exception
        End Try
    End Sub

End Class
