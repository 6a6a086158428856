Public Class DeletedFolder
    Public Property Path As String
    Public Property ParentPath As String
    ''' <summary>
    ''' Starts empty.
    ''' </summary>
    Public Property SubFolders As New List(Of String)
    ''' <summary>
    ''' Defaults to the local time when the instance is created.
    ''' </summary>
    Public Property DeletedAt As Date = Date.Now
End Class
