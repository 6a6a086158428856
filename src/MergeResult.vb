''' <summary>
''' Counters start at zero, Cancelled starts false and AppliedIncoming starts empty.
''' </summary>
Public Class MergeResult
    Public Added As Integer = 0
    Public Merged As Integer = 0
    Public Skipped As Integer = 0
    Public Cancelled As Boolean = False
    Public AppliedIncoming As New List(Of VaultEntry)
End Class
