Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.Json
Imports Krypton.Ribbon
Imports Krypton.Toolkit
Imports NPOI.XSSF.UserModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the form designer (.NET Core)
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _lblStatus As Global.System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents springLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _lblCountdown As Global.System.Windows.Forms.ToolStripStatusLabel
    ' General Menu + Theme + Updates
    Friend WithEvents _mainMenu As MenuStrip
    ' Ribbon control
    Friend WithEvents _ribbon As RibbonControl
    ' File menu
    Friend WithEvents mnuFile As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNew As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrash As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepFile1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuChangePassword As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepFile2 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuLock As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As Global.System.Windows.Forms.ToolStripMenuItem

    ' Tools menu
    Friend WithEvents mnuTools As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTools1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _mnuShowPasswords As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTools2 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuShortcuts As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTimeSettings As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTools3 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBackups As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTools4 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTheme As Global.System.Windows.Forms.ToolStripMenuItem
    ' Theme submenu
    Friend WithEvents _mnuThemeWhite As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuThemeDarkGrey As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuThemeSystem As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuThemeColorful As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuThemeColorfulGreen As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuThemeColorfulBlue As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTheme1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _mnuThemeCustom As Global.System.Windows.Forms.ToolStripMenuItem

    ' Entry menu
    Friend WithEvents mnuEntry As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepEntry1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGenerate As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyUser As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyPass As Global.System.Windows.Forms.ToolStripMenuItem

    ' Help menu
    Friend WithEvents mnuHelp As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManual As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepHelp1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuUpdateSettings As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCheckUpdateNow As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepHelp2 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAbout As Global.System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The live entries, the recycle-bin entries, the folder names and the deleted folders are
    ''' separate lists that the form holds as shared state; every method that moves an item between
    ''' them works on these same fields.
    ''' </summary>
    Private _entries As List(Of VaultEntry)
    Private _deleted As List(Of VaultEntry)
    Private _vaultFolders As List(Of String)
    Private _deletedFolders As List(Of DeletedFolder)
    Private _masterPassword As String

    ''' <summary>
    ''' All six timers are Windows Forms timers, so their Tick handlers run on the UI thread and can
    ''' update the grid, status bar and clipboard without marshalling calls.
    ''' </summary>
    Private _clipboardTimer As System.Windows.Forms.Timer
    Private _hidePasswordsTimer As System.Windows.Forms.Timer
    Private _usernameClearTimer As System.Windows.Forms.Timer
    Private _singleClickTimer As System.Windows.Forms.Timer
    Private _lockTimer As System.Windows.Forms.Timer
    Private _statusTimer As System.Windows.Forms.Timer


    ''' <summary>
    ''' These strings hold copied values between the copy action and the timer tick that acts on
    ''' them, so they may be Nothing whenever nothing is pending.
    ''' </summary>
    Private _lastCopiedPassword As String
    Private _pendingPasswordForPaste As String
    Private _pendingUsernameForClear As String

    Private _notifyIcon As NotifyIcon
    Private _trayCtx As ContextMenuStrip
    Private _gridCtx As ContextMenuStrip
    Private _trayMnuShow As ToolStripMenuItem
    Private _mnuTrayNew As ToolStripMenuItem
    Private _mnuTrayLock As ToolStripMenuItem
    Private _mnuTrayUnlock As ToolStripMenuItem
    Private _mnuTrayPasswords As ToolStripMenuItem
    Private _mnuTrayAbout As ToolStripMenuItem
    ''' <summary>
    ''' A form-level flag: any close handler that reads it sees the same value as the exit path that
    ''' sets it.
    ''' </summary>
    Private _isExiting As Boolean
    Private _lastWindowState As System.Windows.Forms.FormWindowState
    ''' <summary>
    ''' Stored as a DateTime, so an idle time is found by subtracting it from the current time.
    ''' </summary>
    Private _lastActivity As DateTime
    Private _lockWarnShown As Boolean
    Private _gridScrollTopBeforeResize As Integer
    ''' <summary>
    ''' Two separate flags let one unlock request wait while another unlock is already running,
    ''' rather than both running at once.
    ''' </summary>
    Private _unlockInProgress As Boolean
    Private _pendingUnlock As Boolean
    Private _showPasswords As Boolean
    Private _privateOpened As Boolean

    ''' <summary>
    ''' One settings object is kept for the form's lifetime, so every method that reads it sees the
    ''' same values.
    ''' </summary>
    Private _settings As AppSettings

    Private _updateTimer As System.Windows.Forms.Timer
    Private _updateDelayTimer As System.Windows.Forms.Timer
    Private _updateCheckInProgress As Boolean
    Private _applyUpdateOnClose As Boolean

    ''' <summary>
    ''' Being ReadOnly, this can be assigned only in a field initializer or the constructor, so the
    ''' start-up mode is fixed once the form exists.
    ''' </summary>
    Private ReadOnly _startMinimized As Boolean

    Private _themeCtx As ContextMenuStrip
    Private _importCtx As ContextMenuStrip
    Private _exportCtx As ContextMenuStrip
    Private _printCtx As ContextMenuStrip


    ' Ribbon buttons for folder actions
    Private _btnRibbonNewFolder As RibbonButton
    Private _btnRibbonRename As RibbonButton
    Private _btnRibbonDelete As RibbonButton
    Private _deleteCtx As ContextMenuStrip
    Private _btnRibbonMove As RibbonButton

    Private _btnShowPass As RibbonButton

    Private _treeFolders As TreeView
    ' Split host + folders panel + splitter bar
    Private _pnlSplitHost As System.Windows.Forms.Panel
    Private _pnlFolders As System.Windows.Forms.Panel
    Private _splitBar As System.Windows.Forms.Panel
    ''' <summary>
    ''' The dragging flag and the two start values belong together: the start position and start
    ''' width are recorded so each later mouse move can be measured against them.
    ''' </summary>
    Private _splitDragging As Boolean
    Private _splitDragStartX As Integer
    Private _splitDragStartWidth As Integer
    ''' <summary>
    ''' Pixel sizes for the splitter and the two panes; keeping all three at once needs a host at
    ''' least 60 + 6 + 200 = 266 pixels wide.
    ''' </summary>
    Private Const SplitBarWidth As Integer = 6
    Private Const FolderPanelMinWidth As Integer = 60
    Private Const GridPanelMinWidth As Integer = 200
    Private _treeCtx As ContextMenuStrip
    Private _mnuTreeRename As ToolStripMenuItem
    Private _mnuTreeDelete As ToolStripMenuItem
    Private _mnuTreeMoveToFolder As ToolStripMenuItem
    Private _mnuTreeNewFolder As ToolStripMenuItem

    ''' <summary>
    ''' The folder filter and the two Boolean modes all hold filter state for the grid, so code that
    ''' changes one should check how it combines with the others.
    ''' </summary>
    Private _folderFilter As String
    Private _favoritesOnly As Boolean
    Private _uncategorizedOnly As Boolean
    ''' <summary>
    ''' A guard flag that tree event handlers can check, so that changing the tree from code is not
    ''' handled as a user selection.
    ''' </summary>
    Private _suppressTreeEvents As Boolean
    Private _gridDragStartPoint As Point

    ''' <summary>
    ''' ReadOnly fixes only the reference: the set itself is created once and its contents can still
    ''' be added to and cleared. HashSet makes repeated tags collapse into one entry.
    ''' </summary>
    Private ReadOnly _treeSelectedTags As New HashSet(Of String)
    Private _dragHighlightNode As System.Windows.Forms.TreeNode

    ''' <summary>
    ''' Win32 SendMessage declared with Integer parameters; this is enough for messages whose wParam
    ''' and lParam fit in 32 bits, such as the scroll message below.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' WM_VSCROLL asks a window to scroll vertically; the low word of wParam carries the scroll
    ''' code, where SB_LINEUP (0) and SB_LINEDOWN (1) move by one line.
    ''' </summary>
    Private Const WM_VSCROLL As Integer = &H115
    Private Const SB_LINEUP As Integer = 0
    Private Const SB_LINEDOWN As Integer = 1

    ''' <summary>
    ''' Shared ReadOnly, so LoadMultiSizeIcon runs once, during type initialization, and every
    ''' MainForm instance shares the one Icon object.
    ''' </summary>
    Public Shared ReadOnly AppIcon As Icon = LoadMultiSizeIcon()
    Private Shared ReadOnly IconFileName As String = "fenriZa_" & GetType(MainForm).Assembly.GetName().Version.ToString(3) & ".ico"

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' The components container may never have been created, so the Nothing check prevents
            ' a NullReferenceException when the form is disposed.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally, so the base Form always releases its window handle and controls,
            ' even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
