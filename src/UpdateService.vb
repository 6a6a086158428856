' Checks a JSON manifest for a newer version, downloads and verifies the listed files into a
' staging folder, and swaps the staged executable into the application folder. CheckForUpdateAsync
' returns an UpdateInfo only when the manifest version is greater than the running one, and
' DownloadAsync consumes that object. Two JSON marker files beside the executable keep state
' across restarts: the pending marker holds a staging folder and version, and the updated marker
' holds a version string. ApplyUpdate and RecoverFromInterruptedUpdate share the current, old and
' new executable names, so a swap cut short between its renames can be rolled back later.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text.Json
Imports System.Threading.Tasks
Imports System.Windows.Forms

Public Module UpdateService
    ''' <summary>
    ''' Used by CheckForUpdateAsync whenever the caller passes a null, empty or whitespace URL.
    ''' </summary>
    Public Const DefaultUpdateUrl As String = "https://downloads.example/fenriza/update/version.json"

    ''' <summary>
    ''' One client reused for the manifest and every file download; a timeout surfaces as an
    ''' exception, which CheckForUpdateAsync lets through and DownloadAsync turns into False.
    ''' </summary>
    Private ReadOnly _http As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(20)}

    ' self-contained το build αν το shared framework είναι μέσα στο publish folder
    Public Function IsSelfContained() As Boolean
        Try
            ' Trimming the trailing backslash from both paths lets C:\App\ and C:\App compare
            ' equal, case-insensitively.
            Dim fwDir As String = RuntimeEnvironment.GetRuntimeDirectory().TrimEnd("\"c)
            Dim baseDir As String = AppContext.BaseDirectory.TrimEnd("\"c)
            Return String.Equals(fwDir, baseDir, StringComparison.OrdinalIgnoreCase)
        Catch
            ' Any failure counts as framework-dependent, which makes CheckForUpdateAsync pick the
            ' withnet file list.
            Return False
        End Try
    End Function

    Public Function CurrentVersion() As String
        Return Application.ProductVersion
    End Function

    Private Function IsNewer(serverVersion As String, current As String) As Boolean
        Try
            ' Version compares part by part, so 1.10.0 beats 1.9.5, and a missing part counts as
            ' lower, so 1.2 is less than 1.2.0.
            Return New Version(serverVersion) > New Version(current)
        Catch
            ' A string that Version cannot parse, such as one with a text suffix, means no update
            ' is offered.
            Return False
        End Try
    End Function

    Private Function WithCacheBuster(url As String) As String
        ' The tick count makes every URL unique so caches return fresh content; a URL already
        ' holding a query gets &t= instead of ?t=.
        Dim t As String = DateTime.UtcNow.Ticks.ToString()
        Return url & If(url.Contains("?"), "&", "?") & "t=" & t
    End Function

    ' ---------- Pending marker ----------

    Public Function GetPendingMarkerPath() As String
        ' Both markers sit beside the executable, so they persist only when the application folder
        ' is writable.
        Return Path.Combine(AppContext.BaseDirectory, "pending-update.json")
    End Function

    Public Sub WritePendingMarker(stagingDir As String, version As String)
        Try
            ' The lowercase property names written here are the ones ReadPendingMarker and
            ' ReadPendingVersion look up.
            Dim json As String = JsonSerializer.Serialize(New With {.version = version, .source = stagingDir},
                                                          New JsonSerializerOptions() With {.WriteIndented = True})
            File.WriteAllText(GetPendingMarkerPath(), json)
        Catch
            ' The error goes on to the caller, which then does not count the update as pending.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the staging folder, or Nothing when the file is absent, unreadable, not JSON or
    ''' lacks a source property.
    ''' </summary>
    Public Function ReadPendingMarker() As String
        Try
            If Not File.Exists(GetPendingMarkerPath()) Then Return Nothing
            Dim doc As JsonDocument = JsonDocument.Parse(File.ReadAllText(GetPendingMarkerPath()))
            Return doc.RootElement.GetProperty("source").GetString()
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same parsing as ReadPendingMarker but for the version field; each call rereads the file.
    ''' </summary>
    Public Function ReadPendingVersion() As String
        Try
            If Not File.Exists(GetPendingMarkerPath()) Then Return Nothing
            Dim doc As JsonDocument = JsonDocument.Parse(File.ReadAllText(GetPendingMarkerPath()))
            Return doc.RootElement.GetProperty("version").GetString()
        Catch
            Return Nothing
        End Try
    End Function

    Public Sub ClearPendingMarker()
        Try
            ' Delete failures are swallowed, so a locked marker stays and is read again later.
            If File.Exists(GetPendingMarkerPath()) Then File.Delete(GetPendingMarkerPath())
        Catch
        End Try
    End Sub

    ' ---------- Updated marker ----------

    Public Function GetUpdatedMarkerPath() As String
        Return Path.Combine(AppContext.BaseDirectory, "updated.json")
    End Function

    Public Sub WriteUpdatedMarker(version As String)
        Try
            ' Unlike WritePendingMarker, any failure here is ignored, so the caller cannot tell
            ' whether the marker was written.
            Dim json As String = JsonSerializer.Serialize(New With {.version = version}, New JsonSerializerOptions() With {.WriteIndented = True})
            File.WriteAllText(GetUpdatedMarkerPath(), json)
        Catch
        End Try
    End Sub

    Public Function ReadUpdatedVersion() As String
        Try
            If Not File.Exists(GetUpdatedMarkerPath()) Then Return Nothing
            Dim doc As JsonDocument = JsonDocument.Parse(File.ReadAllText(GetUpdatedMarkerPath()))
            Return doc.RootElement.GetProperty("version").GetString()
        Catch
            Return Nothing
        End Try
    End Function

    Public Sub ClearUpdatedMarker()
        Try
            If File.Exists(GetUpdatedMarkerPath()) Then File.Delete(GetUpdatedMarkerPath())
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns False without touching the application folder when the staging folder has no
    ''' executable; otherwise copies it in under the new name, renames current to old, then new to
    ''' current.
    ''' </summary>
    Public Function ApplyUpdate(stagingDir As String) As Boolean
        Dim baseDir As String = AppContext.BaseDirectory
        Dim exeCurrent As String = Path.Combine(baseDir, "fenriZa.exe")
        Dim exeOld As String = Path.Combine(baseDir, "fenriZa.old.exe")
        Dim exeNew As String = Path.Combine(baseDir, "fenriZa.new.exe")
        Try
            Dim stagingExe As String = Path.Combine(stagingDir, "fenriZa.exe")
            If Not File.Exists(stagingExe) Then Return False

            ' Copying to the new name first means a failed or partial copy leaves the current
            ' executable untouched.
            File.Copy(stagingExe, exeNew, True)

            Dim stagingManual As String = Path.Combine(stagingDir, "Manual.pdf")
            ' The manual is optional, and a failed copy of it does not stop the swap.
            If File.Exists(stagingManual) Then
                Try
                    File.Copy(stagingManual, Path.Combine(baseDir, "Manual.pdf"), True)
                Catch
                End Try
            End If

            ' File.Move throws when the destination exists, so a leftover old file is removed
            ' first; if that delete fails, the Move throws and the catch block rolls back.
            If File.Exists(exeOld) Then TryDelete(exeOld)
            If File.Exists(exeCurrent) Then File.Move(exeCurrent, exeOld)

            File.Move(exeNew, exeCurrent)

            ' This delete may fail while the old file is in use; the failure is ignored and
            ' RecoverFromInterruptedUpdate retries it.
            TryDelete(exeOld)
            Return True
        Catch
            Try
                ' Restores only when the current name is empty, so a new executable that was
                ' already moved into place stays.
                If Not File.Exists(exeCurrent) AndAlso File.Exists(exeOld) Then
                    File.Move(exeOld, exeCurrent)
                End If
            Catch
            End Try
            TryDelete(exeNew)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores the old copy when a swap stopped after current was renamed to old but before new
    ''' took its place, then removes old and new leftovers.
    ''' </summary>
    Public Sub RecoverFromInterruptedUpdate()
        Dim baseDir As String = AppContext.BaseDirectory
        Dim exeCurrent As String = Path.Combine(baseDir, "fenriZa.exe")
        Dim exeOld As String = Path.Combine(baseDir, "fenriZa.old.exe")
        Dim exeNew As String = Path.Combine(baseDir, "fenriZa.new.exe")
        Try
            If Not File.Exists(exeCurrent) AndAlso File.Exists(exeOld) Then
                File.Move(exeOld, exeCurrent)
            End If
            ' This delete runs after the restore check, so the old copy is not removed while it is
            ' the only executable.
            TryDelete(exeOld)
            TryDelete(exeNew)
        Catch
        End Try
    End Sub

    Public Sub CleanStaging(stagingDir As String)
        Try
            If Directory.Exists(stagingDir) Then Directory.Delete(stagingDir, True)
        Catch
        End Try
    End Sub

    Private Sub TryDelete(path As String)
        Try
            If File.Exists(path) Then File.Delete(path)
        Catch
        End Try
    End Sub

    Private Function IsInsideFolder(folder As String, fullPath As String) As Boolean
        Dim root As String = Path.GetFullPath(folder)
        ' Without the trailing separator, C:\stagingX would pass a prefix test against C:\staging.
        If Not root.EndsWith(Path.DirectorySeparatorChar) Then root &= Path.DirectorySeparatorChar.ToString()
        ' fullPath must already be absolute and normalized, as DownloadAsync ensures with
        ' GetFullPath.
        Return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Network, HTTP status and JSON errors propagate to the caller; only a blank or not-newer
    ''' version yields Nothing.
    ''' </summary>
    Public Async Function CheckForUpdateAsync(updateUrl As String) As Task(Of UpdateInfo)
        Dim url As String = If(String.IsNullOrWhiteSpace(updateUrl), DefaultUpdateUrl, updateUrl)
        Dim json As String = Await _http.GetStringAsync(WithCacheBuster(url))

        Using doc As JsonDocument = JsonDocument.Parse(json)
            Dim root As JsonElement = doc.RootElement
            Dim ver As String = root.GetProperty("version").GetString()
            If String.IsNullOrWhiteSpace(ver) Then Return Nothing
            If Not IsNewer(ver, CurrentVersion()) Then Return Nothing

            ' released is required and a missing property throws, whereas notes is optional.
            Dim released As String = root.GetProperty("released").GetString()

            Dim notes As New List(Of String)()
            Dim notesEl As JsonElement
            ' Blank entries are dropped and the rest joined with CRLF, so ["Fix A", "", "Fix B"]
            ' gives two lines; a non-string entry throws.
            If root.TryGetProperty("notes", notesEl) AndAlso notesEl.ValueKind = JsonValueKind.Array Then
                For Each n As JsonElement In notesEl.EnumerateArray()
                    Dim s As String = n.GetString()
                    If Not String.IsNullOrWhiteSpace(s) Then notes.Add(s)
                Next
            End If

            ' The files object holds one list per build kind: a self-contained build takes
            ' withoutnet, a framework-dependent one withnet.
            Dim flavor As String = If(IsSelfContained(), "withoutnet", "withnet")
            Dim filesEl As JsonElement = root.GetProperty("files").GetProperty(flavor)
            Dim files As New List(Of UpdateFileInfo)()
            ' Each entry needs name, url, sha256 and a numeric size; a missing field aborts the
            ' whole check.
            For Each f As JsonElement In filesEl.EnumerateArray()
                files.Add(New UpdateFileInfo() With {
                    .Name = f.GetProperty("name").GetString(),
                    .Url = f.GetProperty("url").GetString(),
                    .Sha256 = f.GetProperty("sha256").GetString(),
                    .Size = f.GetProperty("size").GetInt64()
                })
            Next

            Return New UpdateInfo() With {
                .Version = ver,
                .Released = released,
                .Notes = String.Join(vbCrLf, notes),
                .Files = files
            }
        End Using
    End Function

    ''' <summary>
    ''' Downloads each file fully into memory, verifies it, then writes it; the first failure
    ''' returns False and leaves earlier files in staging.
    ''' </summary>
    Public Async Function DownloadAsync(info As UpdateInfo, stagingDir As String) As Task(Of Boolean)
        Try
            Directory.CreateDirectory(stagingDir)

            For Each f As UpdateFileInfo In info.Files
                If String.IsNullOrWhiteSpace(f.Url) Then Return False

                ' The timeout covers the wait for the headers only, so a large file on a slow
                ' line is not cut off while its body is still coming in.
                Dim bytes As Byte()
                Using resp As HttpResponseMessage = Await _http.GetAsync(WithCacheBuster(f.Url), HttpCompletionOption.ResponseHeadersRead)
                    resp.EnsureSuccessStatusCode()
                    bytes = Await resp.Content.ReadAsByteArrayAsync()
                End Using

                ' SHA-256 έλεγχος: ένα αρχείο χωρίς sha στον manifest απορρίπτεται
                If String.IsNullOrWhiteSpace(f.Sha256) Then Return False
                ' BitConverter gives uppercase hex pairs joined by dashes; stripping the dashes
                ' and lowering gives the usual 64-character form.
                Dim hash As String = BitConverter.ToString(SHA256.Create().ComputeHash(bytes)).Replace("-", "").ToLowerInvariant()
                If Not String.Equals(hash, f.Sha256, StringComparison.OrdinalIgnoreCase) Then Return False

                ' A manifest size of zero or below skips this length check.
                If f.Size > 0 AndAlso bytes.Length <> f.Size Then Return False

                ' GetFullPath resolves .. segments and a rooted name replaces stagingDir, so a
                ' name like ..\x.exe lands outside and is rejected.
                Dim target As String = Path.GetFullPath(Path.Combine(stagingDir, f.Name))
                If Not IsInsideFolder(stagingDir, target) Then Return False

                File.WriteAllBytes(target, bytes)
            Next
            Return True
        Catch
            ' Any exception, including timeouts, HTTP errors and write failures, becomes False.
            Return False
        End Try
    End Function
End Module
