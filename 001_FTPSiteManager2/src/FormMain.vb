' Declares part of the main window form: Win32 imports for reading key state, raising a window and
' reading or writing INI-style profile files; the controls of the ribbon, the local and server
' file lists and their status bars; and private fields for paths, file collections, transfer
' timing and child forms. Each control field is declared WithEvents, so any method in the class
' with a matching Handles clause is attached to that control's events when the field is assigned.
' Reference fields start as Nothing until assigned, except the collections and image lists created
' with New. The Dispose override releases the designer's component container before the base form
' is disposed.
Imports System.Runtime.InteropServices
Imports FTPSiteManager2.Globals
Imports FTPSiteManager2.MultiXceedFtp
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Elegant.Ui
Imports System.Runtime

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Win32 returns a Short whose high-order bit is set while the key is down, so a negative
    ''' result means pressed. Plain Keys members are virtual-key codes and can be passed directly.
    ''' Modifier flags such as Keys.Shift occupy higher bits and are not codes this call accepts.
    ''' </summary>
    <DllImport("user32.dll")> _
    Private Shared Function GetAsyncKeyState(ByVal vkey As Keys) As Short
    End Function

    ''' <summary>
    ''' Returns nonzero when Windows brought the window to the front and zero when it refused. The
    ''' handle is typically a form's Handle property.
    ''' </summary>
    <DllImport("user32")> _
    Public Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Binds the wide-character variant, so strings are passed as UTF-16. The caller must pass
    ''' lpReturnedString already filled to at least nSize characters, for example Space(256) with
    ''' nSize 256, because the API writes into that buffer. The return value is the number of
    ''' characters copied without the terminating null, so Left(buffer, result) extracts the value.
    ''' When the key is absent, lpDefault is copied instead.
    ''' </summary>
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Passing Nothing for lpString removes the key. Passing Nothing for lpKeyName removes the
    ''' whole section. A zero result means the write failed.
    ''' </summary>
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

#Region "Forms Designer variables"

    ''' <summary>
    ''' Ribbon, backstage and menu controls of the form; WithEvents lets their Click and similar
    ''' events be handled declaratively.
    ''' </summary>
    Friend WithEvents RibbonTabConnection As Elegant.Ui.RibbonTabPage
    Friend WithEvents RibbonGroup1 As Elegant.Ui.RibbonGroup
    Friend WithEvents formFrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents RibbonFile As Elegant.Ui.Ribbon
    Friend WithEvents ApplicationMenu1 As Elegant.Ui.ApplicationMenu
    Friend WithEvents ToggleButton1 As Elegant.Ui.ToggleButton
    Friend WithEvents boutonConnect As Elegant.Ui.Button
    Friend WithEvents Separator1 As Elegant.Ui.Separator
    Friend WithEvents boutonAdd As Elegant.Ui.Button
    Friend WithEvents boutonRemove As Elegant.Ui.Button
    Friend WithEvents Separator2 As Elegant.Ui.Separator
    Friend WithEvents boutonProperties As Elegant.Ui.Button
    Friend WithEvents ContextMenuExtenderProvider1 As Elegant.Ui.ContextMenuExtenderProvider
    Friend WithEvents boutonUploadSite As Elegant.Ui.Button
    Friend WithEvents RibbonTabTools As Elegant.Ui.RibbonTabPage
    Friend WithEvents boutonDisconnect As Elegant.Ui.Button
    Friend WithEvents BackstageView1 As Elegant.Ui.BackstageView
    Friend WithEvents BackstageViewPage1 As Elegant.Ui.BackstageViewPage
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuLocalFiles As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuServerFiles As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The Global prefix resolves the type from the root namespace, so a nested namespace or member
    ''' named FTPSiteManager2 cannot shadow it.
    ''' </summary>
    Friend WithEvents multiXceed As Global.FTPSiteManager2.MultiXceedFtp
#End Region

    Private relativeLocalPath As String
    Private direc As String
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds three strings at indexes 0 through 2, each
    ''' Nothing until set.
    ''' </summary>
    Private permanentDisplayNames(2) As String
    ''' <summary>
    ''' A Microsoft.VisualBasic.Collection is indexed from 1, not 0. Adding an item with a key that
    ''' is already present throws ArgumentException, so keyed inserts need a Contains check first.
    ''' </summary>
    Private colFilestoTransfer As New Collection
    Private colExtensions As New Collection
    Private imgIconsSmall As New System.Windows.Forms.ImageList
    Private imgIconsLarge As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' Declared without New, so unlike the collections above it is Nothing until assigned; calling
    ''' Add or Count before that throws NullReferenceException.
    ''' </summary>
    Private TimerRemoteDropColde As Collection
    ''' <summary>
    ''' Public, so other classes can read or replace the culture used by this form.
    ''' </summary>
    Public m_cultureInfo As System.Globalization.CultureInfo
    ''' <summary>
    ''' Also Nothing until assigned, the same as the field above.
    ''' </summary>
    Private colRemoteFiles As Collection
    Private relativeRemotePath As String
    Private m_currentCon As FtpConnection
    Private m_transferStart As Long
    Private m_lastUpdate As Long
    Private m_frmProgress As FormProgress
    Private m_frmFileAlreadyExists As FormFileAlreadyExists
    Private m_frmTextPopup As FormTextPopup
    ''' <summary>
    ''' Public, like m_frmLog below, so other classes can reach these child forms directly; both
    ''' start as Nothing.
    ''' </summary>
    Public m_frmDeleteProgress As FormDeleteProgress
    Public m_frmLog As FormTransferLog
    Private m_licence As LMFTPUtilWRP.CLMLicence
    Private m_panLocalRatio As Integer
    Private search As Boolean
    ''' <summary>
    ''' Holds a structure value from Globals, so it always has a default instance rather than
    ''' Nothing.
    ''' </summary>
    Private executeDE As Globals.DirEntry

#Region "Form Designer"
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block guarantees the base form is disposed even if disposing a component
        ' throws.
        Try
            ' When disposing is False the call comes from finalization and managed components must
            ' not be touched. components stays Nothing if no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region


#Region "Connection"
    ''' <summary>
    ''' Ribbon groups and tabs for connection and local or server actions, plus the local file list
    ''' and its columns.
    ''' </summary>
    Friend WithEvents RibbonGroup10 As Elegant.Ui.RibbonGroup

    Friend WithEvents RibbonGroup5 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonTabPageLocal As Elegant.Ui.RibbonTabPage
    Friend WithEvents RibbonGroup9 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonTabPageLocalServer As Elegant.Ui.RibbonTabPage
    Friend WithEvents listLocal As System.Windows.Forms.ListView
    Friend WithEvents ColumnLocalFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnLocalSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnLocalType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnLocalDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents UpdateServerFilesButton As Elegant.Ui.Button
    Friend WithEvents UpdateLocalFilesButton As Elegant.Ui.Button
    Friend WithEvents Label2 As Elegant.Ui.Label
    Friend WithEvents searchText As Elegant.Ui.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ScreenTip1 As Elegant.Ui.ScreenTip
    Friend WithEvents RibbonGroup12 As Elegant.Ui.RibbonGroup
    Friend WithEvents contextualBoutonUploadLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonExecuteLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonCreateNewFolderLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonRefreshLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonRenameLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonDeleteLocal As Elegant.Ui.Button
    Friend WithEvents contextualBoutonRefreshServer As Elegant.Ui.Button
    Friend WithEvents contextualBoutonCreateNewFolderServer As Elegant.Ui.Button
    Friend WithEvents contextualBoutonRenameServer As Elegant.Ui.Button
    Friend WithEvents contextualBoutonDownloadServer As Elegant.Ui.Button
    Friend WithEvents contextualBoutonDeleteServer As Elegant.Ui.Button
    Friend WithEvents contextualBoutonExecuteServer As Elegant.Ui.Button
    ''' <summary>
    ''' A WinForms Timer raises Tick on the UI thread, so its handler can update these controls
    ''' without Invoke.
    ''' </summary>
    Friend WithEvents TimerRemoteDrop As System.Windows.Forms.Timer

#End Region

#Region "Currently"
    ''' <summary>
    ''' Status bars, panels, view-style combo boxes, up-directory buttons and the server file list
    ''' that make up the two-pane file view.
    ''' </summary>
    Friend WithEvents AdvandcedDelete As Elegant.Ui.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As Elegant.Ui.StatusBar
    Friend WithEvents StatusBarNotificationsArea1 As Elegant.Ui.StatusBarNotificationsArea
    Friend WithEvents StatusBarPane2 As Elegant.Ui.StatusBarPane
    Friend WithEvents LabelLocal As Elegant.Ui.Label
    Friend WithEvents StatusBarControlsArea1 As Elegant.Ui.StatusBarControlsArea
    Friend WithEvents StatusBarPane1 As Elegant.Ui.StatusBarPane
    Friend WithEvents LabelNumberLocal As Elegant.Ui.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents LmSystemCombo1 As LMSystemCombo
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents localViewStyle As System.Windows.Forms.ComboBox
    Friend WithEvents butUpDirXP1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Server-side counterpart of listLocal, with the same four columns: file, size, type and date.
    ''' </summary>
    Friend WithEvents listServer As System.Windows.Forms.ListView
    Friend WithEvents ColumnServerFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnServerSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnServerType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnServerDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar2 As Elegant.Ui.StatusBar
    Friend WithEvents StatusBarNotificationsArea2 As Elegant.Ui.StatusBarNotificationsArea
    Friend WithEvents StatusBarPane4 As Elegant.Ui.StatusBarPane
    Friend WithEvents LabelServer As Elegant.Ui.Label
    Friend WithEvents StatusBarControlsArea2 As Elegant.Ui.StatusBarControlsArea
    Friend WithEvents StatusBarPane3 As Elegant.Ui.StatusBarPane
    Friend WithEvents LabelNumberServer As Elegant.Ui.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents cboRemoteDir As System.Windows.Forms.ComboBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents serverViewStyle As System.Windows.Forms.ComboBox
    Friend WithEvents butUpDirRemoteXP1 As System.Windows.Forms.Button
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Separator3 As Elegant.Ui.Separator

#End Region

#Region "Bonus"
    ''' <summary>
    ''' Additional ribbon tabs and groups, the open-project tab control and recent-items list,
    ''' toggles for synchronized browsing and directory comparison, and option buttons.
    ''' </summary>
    Friend WithEvents RibbonTabPage1 As Elegant.Ui.RibbonTabPage
    Friend WithEvents RibbonTabPage2 As Elegant.Ui.RibbonTabPage
    Friend WithEvents RibbonTabPageOptions As Elegant.Ui.RibbonTabPage
    Friend WithEvents RibbonGroup2 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup3 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup4 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup7 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup6 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup11 As Elegant.Ui.RibbonGroup
    Friend WithEvents BackstageViewSeparator3 As Elegant.Ui.BackstageViewSeparator
    Friend WithEvents BackstageViewSeparator4 As Elegant.Ui.BackstageViewSeparator
    Friend WithEvents ribTabControlOpen As Elegant.Ui.TabControl
    Friend WithEvents Panel12 As Elegant.Ui.Panel
    Friend WithEvents ribButOpenOK As Elegant.Ui.Button
    Friend WithEvents TabPage2 As Elegant.Ui.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TabPage1 As Elegant.Ui.TabPage
    Friend WithEvents ListViewRecent As System.Windows.Forms.ListView
    ''' <summary>
    ''' Global prefix again ensures the root-namespace type is resolved.
    ''' </summary>
    Friend WithEvents UcExplorerBrowser1 As Global.FTPSiteManager2.UCExplorerBrowser
    Friend WithEvents ImageListRecent As System.Windows.Forms.ImageList
    Friend WithEvents RibbonGroup13 As Elegant.Ui.RibbonGroup
    Friend WithEvents butToggleSynchBrowsing As Elegant.Ui.ToggleButton
    Friend WithEvents butToggleDirCompare As Elegant.Ui.ToggleButton
    Friend WithEvents RibbonGroup8 As Elegant.Ui.RibbonGroup
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Plain private state placed among the control fields; it is Nothing until a value is stored.
    ''' </summary>
    Private currentProject As String
    Friend WithEvents ImageListBrowse As System.Windows.Forms.ImageList
    Friend WithEvents RibbonGroup14 As Elegant.Ui.RibbonGroup
    Friend WithEvents butOptions As Elegant.Ui.Button
    Friend WithEvents butHelp As Elegant.Ui.Button
    Friend WithEvents butAbout As Elegant.Ui.Button
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents imgToolbars As System.Windows.Forms.ImageList
    Friend WithEvents panelBtnsActionsXP As System.Windows.Forms.Panel
    ''' <summary>
    ''' Upload and download buttons of the LMButtonXP type, hosted in panelBtnsActionsXP.
    ''' </summary>
    Friend WithEvents butDownloadXP As LMButtonXP
    Friend WithEvents butUploadXP As LMButtonXP
#End Region

End Class
