Imports System.Collections.Generic

Public Class VaultData
    Public Property Entries As List(Of VaultEntry)
    Public Property Deleted As List(Of VaultEntry)
    Public Property Folders As List(Of String)
    Public Property DeletedFolders As List(Of DeletedFolder)

    Public Sub New()
        ' Starts with four empty lists; deserialization replaces only properties present in the
        ' JSON, and an explicit null there still yields Nothing, so LoadVault rechecks each.
        Me.Entries = New List(Of VaultEntry)
        Me.Deleted = New List(Of VaultEntry)
        Me.Folders = New List(Of String)
        Me.DeletedFolders = New List(Of DeletedFolder)
    End Sub
End Class
