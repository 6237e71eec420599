Imports CFtpLibrary2
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports MELDEMEX.Options.CBoolOption
Imports MELDEMEX.Options.CStringOption
Imports MELDEMEX.Options.COptions
Imports MELDEMEX.Events.CScheduleEvent
Imports MELDEMEX.Utility
Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
