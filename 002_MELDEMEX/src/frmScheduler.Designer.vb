Imports System.Windows.Forms
Imports System.IO

Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form
    Friend WithEvents CHDownloadsRemote As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHDownloadsSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHUploadsSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHUploadsLocal As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHUploadsRemote As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHUploadsSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents MILocal As CMenu
    Friend WithEvents MILocalUpload As CMenu
    Friend WithEvents MILocalSep1 As CMenu
    Friend WithEvents MILocalDelete As CMenu
    Friend WithEvents MILocalCreateDirectory As CMenu
    Friend WithEvents MILocalRename As CMenu
    Friend WithEvents MILocalRefresh As CMenu
    Friend WithEvents MILocalSep2 As CMenu
    Friend WithEvents MILocalSchedule As CMenu
    Friend WithEvents MILocalsep3 As CMenu
    Friend WithEvents MILocalEncrypt As CMenu
    Friend WithEvents MILocalDecrypt As CMenu
    Friend WithEvents MILocalCopyPath As CMenu
    Friend WithEvents MIExploreCurDir As CMenu
    Friend WithEvents MIOpenSelected As CMenu
    Friend WithEvents MIExploreCurDrv As CMenu
    Friend WithEvents CMLocal As System.Windows.Forms.ContextMenu
    Friend WithEvents SBSch As System.Windows.Forms.StatusBar
    Friend WithEvents SBPQueue As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBPFailures As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbRemote As System.Windows.Forms.StatusBar
    Friend WithEvents SBPRemote As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBLocal As System.Windows.Forms.StatusBar
    Friend WithEvents SBPLocal As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TBScheduler1 As System.Windows.Forms.ToolBar
    Friend WithEvents CHLogFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents FSWatch As System.IO.FileSystemWatcher
    Friend WithEvents SBPDownloads As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBPUploads As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TbDownloads As System.Windows.Forms.ToolBar
    Friend WithEvents TBBDownloadsClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBUploads As System.Windows.Forms.ToolBar
    Friend WithEvents TBBUploadsClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents MIRemoteSep2 As CMenu
    Friend WithEvents MIRemoteSnapshot As CMenu
    Friend WithEvents MIRemoteDownloadNew As CMenu
    Friend WithEvents TBBSep7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBToggleMessageWnd As System.Windows.Forms.ToolBarButton
    Friend WithEvents CMSites As System.Windows.Forms.ContextMenu
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ILFiles As System.Windows.Forms.ImageList
    Friend WithEvents MIHelp As CMenu
    Friend WithEvents MIContents As CMenu
    Friend WithEvents MISupport As CMenu
    Friend WithEvents MIAbout As CMenu
    Friend WithEvents SBPLocalSelected As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBPRemoteSelected As System.Windows.Forms.StatusBarPanel
    Friend WithEvents CHComments As System.Windows.Forms.ColumnHeader
    Friend WithEvents MIMove As CMenu
    Friend WithEvents TBBEnableAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBStartAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBDisableAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents CHSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents LblLocalTop As System.Windows.Forms.Label
    Friend WithEvents MIImportSch As CMenu
    Friend WithEvents MIExportSch As CMenu
End Class
