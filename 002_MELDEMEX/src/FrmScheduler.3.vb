Option Strict Off
Option Explicit On

Imports Rebar
Imports System.Runtime.InteropServices.Marshal

Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region
End Class
