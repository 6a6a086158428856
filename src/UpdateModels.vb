' Plain data holders for a parsed update manifest: the offered version, release text and joined
' notes, plus each downloadable file with its expected SHA-256 and size.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic

Public Class UpdateFileInfo
    Public Property Name As String
    Public Property Url As String
    Public Property Sha256 As String
    Public Property Size As Long
End Class

Public Class UpdateInfo
    Public Property Version As String
    Public Property Released As String
    Public Property Notes As String
    Public Property Files As List(Of UpdateFileInfo)
End Class
