Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient


Partial Public Class FrmScheduler
	Inherits System.Windows.Forms.Form
#Region "Dim Cooment"
	''' <summary>
	''' With WithEvents, any handler declared with Handles m_FTpThread is attached only to the
	''' object this field currently holds. Assigning a new object moves those handlers to it.
	''' </summary>
	Private WithEvents m_FTpThread As CFtpThread
	'Add a task running queue
	Private m_TaskCollection As Collection = New Collection
	Private m_MaxThreads As Integer = 15

	Private m_LvFindItem As CListviewFindItem = New CListviewFindItem
	Private m_ShutDown As Boolean = False

#End Region

	Public Connected As Boolean = False
	Private TrayIconVisible As Boolean = False
	''' <summary>
	''' This creates the thread but does not start it. A Thread object can be started only once, so
	''' running the ping again needs a new Thread.
	''' </summary>
	Private Internet As New Thread(AddressOf OurPing)
	Private PingProcess As New Process
	Private isPingWorking As Boolean = False

	''' <summary>
	''' Windows Forms needs a single-threaded apartment on the UI thread, and the open/save file
	''' dialogs rely on it too.
	''' </summary>
	<STAThread()> _
	Public Shared Sub Main()
		' Runs the message loop on this thread and returns only after this form closes.
		Application.Run(New FrmScheduler)
	End Sub

#Region " Windows Form Designer generated code "

	''' <summary>
	''' Every designer field below stays Nothing until InitializeComponent has run, so no member
	''' that reads them may be called before it.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		FillImageList(ILToolbar, 25)
		FillImageList(ILScheduler, 15)
		FillImageList(ILMenuImages, 15)
		FillImageList(ILFiles, 3)
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' disposing is False when called from the finalizer. Other managed objects must not be
		' touched then, so the components are released only on an explicit Dispose.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer

#End Region
End Class
