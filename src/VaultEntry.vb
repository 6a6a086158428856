Imports System

Public Class VaultEntry
    Public Property Id As String
    Public Property Name As String
    Public Property Website As String
    Public Property Username As String
    Public Property Password As String
    Public Property Notes As String
    Public Property DateAdded As DateTime
    Public Property DateModified As DateTime
    Public Property Folder As String
    Public Property IsFavorite As Boolean

    Public Sub New()
        ' Each new instance gets a unique GUID Id and a local-time DateAdded; when
        ' System.Text.Json fills an object, values present in the file overwrite both.
        Me.Id = Guid.NewGuid().ToString()
        Me.DateAdded = DateTime.Now
    End Sub

    Public Overrides Function ToString() As String
        ' Anything that renders the entry as text shows its website, or Nothing when that is
        ' unset.
        Return Me.Website
    End Function
End Class
