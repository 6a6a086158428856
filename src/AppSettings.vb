''' <summary>
''' Plain data for System.Text.Json; each initializer is the value used when the file lacks that
''' property or no file can be read.
''' </summary>
Public Class AppSettings
    Public Property AutoLockEnabled As Boolean = True
    ''' <summary>
    ''' SettingsService.Load clamps this to 1 through 99 after reading.
    ''' </summary>
    Public Property AutoLockMinutes As Integer = 5
    Public Property WarnBeforeLock As Boolean = True
    Public Property HidePasswordsEnabled As Boolean = True
    ''' <summary>
    ''' Also clamped to 1 through 99 on load.
    ''' </summary>
    Public Property HidePasswordsMinutes As Integer = 1
    Public Property ThemeName As String = "White"
	Public Property CustomFormBack As Integer = 0
	Public Property CustomControlBack As Integer = -1
	Public Property CustomControlFore As Integer = -1
	Public Property CustomAccent As Integer = -1
	Public Property CustomGridBack As Integer = -1
	Public Property CustomGridFore As Integer = -1
	Public Property CustomMenuBack As Integer = -1
	Public Property CustomMenuFore As Integer = -1
	Public Property CustomMenuIconColor As Integer = 0
    Public Property UpdateMode As String = "Automatic"
    Public Property UpdateUrl As String = ""
    Public Property FolderPanelWidth As Integer = 170
    Public Property WindowState As Integer = 0
End Class
