' Declares the fields of a scheduler window: its controls, menus, toolbars, file dialogs, image
' lists, tray icon and timer, plus Win32 imports and the private state the form's other code works
' with. Each control is a Friend WithEvents field, so handlers elsewhere in the partial class can
' attach through Handles clauses, and other code in the assembly can reach the controls. The
' thread fields hold three single Thread references and two parallel arrays, one of CFtpThread and
' one of CFtpPanel, which start as Nothing until assigned. Option Strict Off allows late binding
' and implicit narrowing, which the untyped m_WindowState field depends on.
Option Strict Off
Option Explicit On 
Imports System.Threading
Imports System.xml
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class FrmScheduler
    Inherits Form

    ''' <summary>
    ''' WithEvents means that assigning a new instance to one of these fields moves its
    ''' Handles-bound event handlers to that instance, and assigning Nothing removes them.
    ''' </summary>
    Friend WithEvents TPQueue As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Many menu entries use the CMenu type while others below use the standard MenuItem, so code
    ''' that handles both must use members common to both.
    ''' </summary>
    Friend WithEvents MIRemoteCreateDirectory As CMenu
    Friend WithEvents TCScheduler As System.Windows.Forms.TabControl
    Friend WithEvents MIRemoteSep1 As CMenu
    Friend WithEvents PnlTabControls As System.Windows.Forms.Panel
    Friend WithEvents MIRemoteDownload As CMenu
    Friend WithEvents MIFileSep As CMenu
    ''' <summary>
    ''' The schedule dialogs are separate instances from the queue dialogs further down, so each
    ''' keeps its own FileName and InitialDirectory between uses.
    ''' </summary>
    Friend WithEvents OpenSchdulesFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveScheduleFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MISep4 As CMenu
    ''' <summary>
    ''' These pop-up entries are standard MenuItem fields rather than CMenu.
    ''' </summary>
    Friend WithEvents MIUploadsPopUp As System.Windows.Forms.MenuItem
    Friend WithEvents MIPendingPopUp As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MIRunningPopUp As System.Windows.Forms.MenuItem
    Friend WithEvents MIFailuresPopUp As System.Windows.Forms.MenuItem
    Friend WithEvents MIDownloadsPopUp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents QuickConnectToolBar As System.Windows.Forms.ContextMenu
    Friend WithEvents QuickConnectTlbBtn2 As System.Windows.Forms.MenuItem
    Friend WithEvents QuickPanel As System.Windows.Forms.Panel
    Friend WithEvents TxtAddress As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The rebar wrapper and its bands come from the RebarDotNet library and host toolbar-style
    ''' content in resizable bands.
    ''' </summary>
    Friend WithEvents RebarWrapper1 As RebarDotNet.RebarWrapper
    Friend WithEvents BandWrapper2 As RebarDotNet.BandWrapper
    Friend WithEvents BandWrapper3 As RebarDotNet.BandWrapper
    Friend WithEvents BandWrapper4 As RebarDotNet.BandWrapper
    Friend WithEvents TBScheduler As System.Windows.Forms.ToolBar
    Friend WithEvents TBBConnect As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBDisconnect As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBUpload As System.Windows.Forms.ToolBarButton
    Friend WithEvents MIRemoteDelete As CMenu
    Friend WithEvents MIDisconnect As CMenu
    Friend WithEvents MIRemote As CMenu
    Friend WithEvents ILMenuImages As System.Windows.Forms.ImageList
    Friend WithEvents MIRemoteRename As CMenu
    Friend WithEvents LVQueue As System.Windows.Forms.ListView
    Friend WithEvents PnlLocal As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TBBDownload As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TBBDirectoryInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBCompareDirs As System.Windows.Forms.ToolBarButton
    Friend WithEvents TpDownloads As System.Windows.Forms.TabPage
    Friend WithEvents TBBServerInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBHelp As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' The standard NumericUpDown control clamps its Value to the range between Minimum and
    ''' Maximum.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CHLocalDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHLocalSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHLocalName As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnLocalFolderup As System.Windows.Forms.Button
    Friend WithEvents LblConnection As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnQC As System.Windows.Forms.Button
    Friend WithEvents InternetStatus1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents InternetStatus2 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can update controls
    ''' directly without Invoke, but a long handler stalls the window.
    ''' </summary>
    Friend WithEvents LogTimer As System.Windows.Forms.Timer
    Friend WithEvents LvFailures As System.Windows.Forms.ListView
    Friend WithEvents TxtPort As System.Windows.Forms.TextBox
    Friend WithEvents CmbLocal As System.Windows.Forms.ComboBox
    Friend WithEvents LVScheduler As System.Windows.Forms.ListView
    Friend WithEvents PanelLocalTop As System.Windows.Forms.Panel
    Friend WithEvents LvLocal As System.Windows.Forms.ListView
    Friend WithEvents TBBStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents CHSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHAction As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVDownloads As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CHLocalFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHDownloadsLocal As System.Windows.Forms.ColumnHeader
    Friend WithEvents TPFailures As System.Windows.Forms.TabPage
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MISep As CMenu
    Friend WithEvents CHRemotefolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHDownloadsSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHLastRunTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHNextRunTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PnlThread As System.Windows.Forms.Panel
    Friend WithEvents SPLTScheduler As System.Windows.Forms.Splitter
    Friend WithEvents TpUploads As System.Windows.Forms.TabPage
    Friend WithEvents TBBClear1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SpltStatus As System.Windows.Forms.Splitter
    Friend WithEvents TBBNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MIConnect As CMenu
    Friend WithEvents SaveQueueFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenQueueFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MISep3 As CMenu
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LblThreadsStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal. Under Option Strict Off, assigning it to an Integer
    ''' converts implicitly and rounds halves to even. For example, 2.5 becomes 2.
    ''' </summary>
    Friend WithEvents UDThreads As System.Windows.Forms.NumericUpDown
    Friend WithEvents MISep2 As CMenu
    Friend WithEvents PnlQueueAttempts As System.Windows.Forms.Panel
    Friend WithEvents TBBResubmit As System.Windows.Forms.ToolBarButton
    Friend WithEvents SpltSchedular1 As System.Windows.Forms.Splitter
    Friend WithEvents MIExplore As CMenu
    ''' <summary>
    ''' This RichTextBox keeps its text formatting, unlike a plain TextBox.
    ''' </summary>
    Friend WithEvents RFTSvrMsg As System.Windows.Forms.RichTextBox
    Friend WithEvents IFiles As System.Windows.Forms.ImageList
    Friend WithEvents TxtUsername As System.Windows.Forms.TextBox
    Friend WithEvents MISep1 As CMenu
    Friend WithEvents MIClone As CMenu
    Friend WithEvents TBBDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ILToolbar As System.Windows.Forms.ImageList
    Friend WithEvents TPThreads As System.Windows.Forms.TabPage
    Friend WithEvents MIRemoteCopyPath As CMenu
    Friend WithEvents LvUploads As System.Windows.Forms.ListView
    Friend WithEvents ILScheduler As System.Windows.Forms.ImageList
    Friend WithEvents MMScheduler As System.Windows.Forms.MainMenu
    Friend WithEvents MIFile As CMenu
    Friend WithEvents MISchedule As CMenu
    Friend WithEvents MINew As CMenu
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MIEdit As CMenu
    Friend WithEvents MIDelete As CMenu
    Friend WithEvents MIOptions As CMenu
    ''' <summary>
    ''' The remote listing uses the CFtpListView type rather than a standard ListView.
    ''' </summary>
    Friend WithEvents LvRemote As CFtpListView
    Friend WithEvents MICopyFile As CMenu
    Friend WithEvents CHRemoteName As System.Windows.Forms.ColumnHeader
    Friend WithEvents MIPasteFile As CMenu
    Friend WithEvents CHQueueSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents TBQueue As System.Windows.Forms.ToolBar
    Friend WithEvents MIRemoteSchedule As CMenu
    Friend WithEvents TBFailures As System.Windows.Forms.ToolBar
    Friend WithEvents CHRemoteSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CHRemoteDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CHRemoteFlags As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents PnlRemote As System.Windows.Forms.Panel
    Friend WithEvents CHQueueLocal As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' UPAttempts is a second NumericUpDown and follows the same Decimal conversion rule as
    ''' UDThreads.
    ''' </summary>
    Friend WithEvents UPAttempts As System.Windows.Forms.NumericUpDown
    Friend WithEvents CMScheduler As System.Windows.Forms.ContextMenu
    Friend WithEvents PanelRemoteTop As System.Windows.Forms.Panel
    Friend WithEvents CMTransfer As System.Windows.Forms.ContextMenu
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CmbRemote As System.Windows.Forms.ComboBox
    Friend WithEvents MIOpen As CMenu
    Friend WithEvents BtnRemote As System.Windows.Forms.Button
    Friend WithEvents MILocation As CMenu
    Friend WithEvents LblRemotetop As System.Windows.Forms.Label
    Friend WithEvents LblAttempts As System.Windows.Forms.Label
    Friend WithEvents MIRemoteRefreshDirectory As CMenu
    Friend WithEvents MIClearList As CMenu
    Friend WithEvents CHQueueRemote As System.Windows.Forms.ColumnHeader
    Friend WithEvents MIShutdown As CMenu
    Friend WithEvents TBBLoadQueue As System.Windows.Forms.ToolBarButton
    Friend WithEvents MIStart As CMenu
    ''' <summary>
    ''' A NotifyIcon that is still visible when the process ends can stay in the system tray until
    ''' the pointer passes over it, so it is normally hidden or disposed during shutdown.
    ''' </summary>
    Friend WithEvents NIScheduler As System.Windows.Forms.NotifyIcon
    Friend WithEvents CMNotifyIcon As System.Windows.Forms.ContextMenu
    Friend WithEvents MIShowMe As System.Windows.Forms.MenuItem
    Friend WithEvents ILImageFiles As System.Windows.Forms.ImageList
    Friend WithEvents MiNIShutDown As System.Windows.Forms.MenuItem
    Friend WithEvents TBBIdle As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSaveQueue As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSep2 As System.Windows.Forms.ToolBarButton

    ''' <summary>
    ''' The designer container collects components that have no parent control, so that they are
    ''' disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region " Windows API "

    ''' <summary>
    ''' Declare statements inside a class are implicitly Shared, so this Public import can be called
    ''' as FrmScheduler.ShellExecute without an instance. The Alias selects the ANSI entry point, so
    ''' string arguments are marshaled as ANSI text.
    ''' </summary>
    Public Declare Function ShellExecute Lib "Shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal Operation As String, _
    ByVal OpenFile As String, ByVal Parameters As String, ByVal DefaultDirectory As String, ByVal ShowCmd As Integer) As _
    Boolean

    ''' <summary>
    ''' OpenIcon restores a minimized window. FindWindow returns 0 when no top-level window matches
    ''' the class name and title.
    ''' </summary>
    Declare Function OpenIcon Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' The wCmd argument selects which related window GetWindow returns, and the result is 0 when
    ''' no such window exists.
    ''' </summary>
    Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    ''' <summary>
    ''' Windows can refuse a foreground change requested by a process that is not already in the
    ''' foreground, so a nonzero result is not guaranteed.
    ''' </summary>
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    'Custom declaractions
    Private Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As IntPtr, ByVal lpString As String) As Integer
    ''' <summary>
    ''' These two private imports take IntPtr handles, so they accept Form.Handle directly. The
    ''' Integer-typed imports above need the handle converted first.
    ''' </summary>
    Private Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer


#End Region
#Region " Private Data "
    'A reference to the splash screen inorder to be closed
    Private Spl As SplashScreen

    'The task collection that contains the scheduled tasks

    'Application path is to be stored in this variable
    Private m_AppPath As String

    'Application File name is to be stored in this variable,
    Private m_FileName As String
    ''' <summary>
    ''' The Lic field is Nothing until code assigns a licence object to it.
    ''' </summary>
    Private Lic As LicencingFile.Licence

#End Region
#Region "Threads"

    'Main Thread for Scheduler
    Private m_ScheduleThread As Thread
    ''' <summary>
    ''' The queue thread and failures thread fields sit next to m_ScheduleThread. Each one is
    ''' Nothing until a Thread is created and assigned to it.
    ''' </summary>
    Private m_QueueThread As Thread
    Private m_FailuresThread As Thread


    'Collection that holds all the threads
    Private m_FtpThreads() As CFtpThread

    'Collection that holds all the threads panels
    Private m_FtpThreadPanels() As CFtpPanel

    'Max Number of Threads possible

    'Main thread windows pane
    Private m_FtpThreadMainPanel As CFtpPanel

#End Region

    ''' <summary>
    ''' Integer fields start at 0 until code assigns them, so both previous-column values begin at
    ''' the first column's index.
    ''' </summary>
    Private m_DPrevColumn As Integer
    Private m_UPrevColumn As Integer
    ''' <summary>
    ''' m_WindowState has no As clause, so under Option Strict Off it is an Object. Value types
    ''' stored in it are boxed, and comparisons on it are resolved at run time.
    ''' </summary>
    Public m_WindowState


    'Implement the mouse down event
    Public m_MouseDown As Boolean

    ''' <summary>
    ''' m_adding is a Public Boolean that starts as False.
    ''' </summary>
    Public m_adding As Boolean

#Region " Copy / Paste variables"
    ''' <summary>
    ''' String fields start as Nothing rather than an empty string, so code that reads
    ''' m_CopiedFilePath before anything has been copied must handle Nothing.
    ''' </summary>
    Private m_CopiedFilePath As String
#End Region
    ''' <summary>
    ''' DriveCount starts at 0 until code assigns it.
    ''' </summary>
    Private DriveCount As Integer
    ''' <summary>
    ''' Bookmark_Site starts as Nothing, like the other String fields.
    ''' </summary>
    Private Bookmark_Site As String
End Class
