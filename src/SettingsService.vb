Imports System.IO
Imports System.Text.Json

Public Class SettingsService
    ''' <summary>
    ''' Computed once per run; the file always lives in the program's own directory.
    ''' </summary>
    Private Shared ReadOnly DefaultSettingsPath As String = Path.Combine(AppContext.BaseDirectory, "settings.json")

    Public Shared Function GetSettingsPath() As String
        Return DefaultSettingsPath
    End Function

    Public Shared Function Load() As AppSettings
        ' A missing file, a read error or invalid JSON leaves s as Nothing, and so does JSON
        ' holding only null; all of these fall back to defaults.
        Dim s As AppSettings = Nothing
        Try
            If File.Exists(DefaultSettingsPath) Then
                Dim json = File.ReadAllText(DefaultSettingsPath)
                s = JsonSerializer.Deserialize(Of AppSettings)(json)
            End If
        Catch
        End Try

        If s Is Nothing Then s = New AppSettings

        ' Example: a stored 0 becomes 1 and a stored 150 becomes 99.
        If s.AutoLockMinutes < 1 Then s.AutoLockMinutes = 1
        If s.AutoLockMinutes > 99 Then s.AutoLockMinutes = 99
        If s.HidePasswordsMinutes < 1 Then s.HidePasswordsMinutes = 1
        If s.HidePasswordsMinutes > 99 Then s.HidePasswordsMinutes = 99

        Return s
    End Function

    Public Shared Sub Save(settings As AppSettings)
        ' A serialization or write error is told to the user, since the changes would otherwise be
        ' lost unseen at the next start.
        Try
            Dim json = JsonSerializer.Serialize(settings, New JsonSerializerOptions With {
                .WriteIndented = True
            })
            File.WriteAllText(DefaultSettingsPath, json)
        Catch ex As Exception
            MessageBox.Show("Αδυναμία αποθήκευσης των ρυθμίσεων: " & ex.Message, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
