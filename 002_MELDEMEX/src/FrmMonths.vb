''' <summary>
''' Month picker: all twelve boxes start checked, and OK returns DialogResult.OK.
''' </summary>
Public Class FrmMonths

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
