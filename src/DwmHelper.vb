Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Module DwmHelper
    Private Const DWMWA_USE_IMMERSIVE_DARK_MODE As Integer = 20

    ' Sets dark mode on the title bar (Windows API)
    <DllImport("dwmapi.dll", PreserveSig:=False)>
    Private Sub DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer)
    End Sub

    ' Applies dark mode to the form's title bar (Windows API)
    Public Sub ApplyTitleBarTheme(frm As Form, useDarkMode As Boolean)
        ' With PreserveSig set to False, a failing HRESULT from DWM surfaces as an exception, so
        ' any failure is swallowed here and the title bar keeps its current styling.
        Try
            ' DWM reads this attribute as a 4-byte integer boolean, so the flag becomes 1 or 0 and
            ' is passed by reference with its size.
            Dim darkModeValue As Integer = If(useDarkMode, 1, 0)
            ' DWMWA_USE_IMMERSIVE_DARK_MODE — attribute index (20)
            DwmSetWindowAttribute(frm.Handle, DWMWA_USE_IMMERSIVE_DARK_MODE, darkModeValue, Marshal.SizeOf(Of Integer)())
        Catch
        End Try
    End Sub
    ' Tells whether dark mode is currently on
    Public Function IsDarkTheme() As Boolean

        ' Returns the application's theme flag, not the system preference.
        Return ThemeManager.IsDark

    End Function

    ''' <summary>
    ''' AppsUseLightTheme of 0 means dark, so a stored 0 gives True and 1 gives False.
    ''' </summary>
    Private Function IsWindowsDarkRegistry() As Boolean
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Themes\Personalize")
            If key IsNot Nothing Then
                Dim value = key.GetValue("AppsUseLightTheme")
                If value IsNot Nothing Then
                    Return CInt(value) = 0
                End If
            End If
        Catch
        End Try
        ' A missing key, a missing value or a read error all fall through to False, meaning light.
        Return False
    End Function
End Module
