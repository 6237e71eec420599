' Declares delegate signatures for callbacks that take list view items, text with a colour, paths
' or loosely typed objects, or take nothing. Option Strict Off lets PanelDelegate's parameter,
' which has no As clause, default to Object. No code here calls them.
Option Strict Off
Imports System.Windows.Forms
Public Delegate Sub AddToQueueDelegate(ByVal Index As Integer)
Public Delegate Sub AddItemDelegate(ByVal Item As ListViewItem)
Public Delegate Sub RtfDelegate(ByVal Txt As String, ByVal TxtColor As Drawing.Color)
Public Delegate Sub TimeDelegate()
Public Delegate Sub CheckDelegate()
Public Delegate Sub PanelDelegate(ByVal Item)
Public Delegate Sub CheckForRefreshDelegate(ByVal item As ListViewItem)
Public Delegate Sub ClearItemsDelegate()
Public Delegate Sub DeleteScheduleDelegate(ByVal item As ListViewItem)
Public Delegate Sub RemoveCacheDelegate(ByVal path As String)
Public Delegate Sub SetRefreshTextDelegate()
Public Delegate Sub AddToQueueDelegateTime()
Public Delegate Sub StartFailuresThread()

Public Delegate Sub SaveToFileDelegate(ByVal args As Object)
Public Delegate Sub DlgAddItemToRemoteCmb(ByVal item As Object)
Public Delegate Sub DlgDeleteItemFromRemoteCmb(ByVal item As Object)
Public Delegate Sub DlgSetPnlRemoteEnable(ByVal Enable As Object)
Public Delegate Sub DlgSetRemoteStatus(ByVal Status As Object)
Public Delegate Sub DlgAddToRefreshCollection(ByVal path As String)
Public Delegate Sub SetLabelText(ByVal s As String)
