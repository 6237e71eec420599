''' <summary>
''' Empty class body for the About dialog opened from the Help menu.
''' </summary>
Public Class About

End Class
