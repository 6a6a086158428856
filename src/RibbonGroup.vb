Imports System.ComponentModel
Imports System.Windows.Forms
Imports Krypton.Ribbon

''' <summary>
''' Holds the buttons of one ribbon group and rebuilds the group's items from Members in a chosen
''' layout, placing the right-side entries before the left-side ones.
''' </summary>
Public Class RibbonGroup
	Public ReadOnly Tab As RibbonTab
	Public ReadOnly Group As KryptonRibbonGroup
	Public ReadOnly Lines As KryptonRibbonGroupLines
	' AddRight = True  -> gehört nach rechts
	' AddRight = False -> gehört nach links
	Public ReadOnly Members As New List(Of KeyValuePair(Of Boolean, RibbonButton))

	''' <summary>
	''' Only stores the references; the group stays unchanged until Arrange is called.
	''' </summary>
	Public Sub New(tab As RibbonTab, group As KryptonRibbonGroup, lines As KryptonRibbonGroupLines)
		Me.Tab = tab
		Me.Group = group
		Me.Lines = lines
	End Sub
	''' <summary>
	''' Ordnet die Group.Items basierend auf Members und LayoutMode neu an.
	''' </summary>
	Public Sub Arrange(mode As RibbonLayoutMode)
		If Group Is Nothing Then Exit Sub
		' Clearing first makes each call rebuild the group instead of appending. A mode not
		' handled below leaves the group empty.
		Group.Items.Clear()
		' Alle Container + Buttons einsammeln (nur Buttons, keine Lines)
		Dim ancor = Members.Where(Function(m) m.Key).Select(Function(m) m.Value.Inner).ToArray
		Dim pflicht = Members.Where(Function(m) Not m.Key).Select(Function(m) m.Value.Inner).ToList
		' Jetzt nach Layout anordnen
		Select Case mode
			' With 2 right and 3 left buttons this gives one Lines holding both right buttons,
			' then three single-button Lines.
			Case RibbonLayoutMode.ClassicOffice
				' Erst alle rechts
				If ancor.Length > 0 Then
					Group.Items.Add(MakeLines(ancor))
				End If
				' Dann links, jeweils neue Line (einspaltig)
				For Each b In pflicht
					Group.Items.Add(MakeLines({b}))
				Next
			Case RibbonLayoutMode.SameLine
				Group.Items.Add(MakeLines([ancor].Concat(pflicht).ToArray))

			Case RibbonLayoutMode.EqualWidth
				' Gives the same single Lines as SameLine.
				Group.Items.Add(MakeLines([ancor].Concat(pflicht).ToArray))
			Case RibbonLayoutMode.Grid2xN
				Dim all = [ancor].Concat(pflicht).ToArray
				' Chunks of two: 5 buttons give Lines of 2, 2 and 1 in that order.
				For i = 0 To all.Length - 1 Step 2
					Group.Items.Add(MakeLines(all.Skip(i).Take(2).ToArray))
				Next
		End Select
	End Sub
	''' <summary>
	''' Builds a fresh container on each call, so the stored Lines field is never reused here.
	''' </summary>
	Private Function MakeLines(buttons As KryptonRibbonGroupButton()) As KryptonRibbonGroupLines
		Dim lines As New KryptonRibbonGroupLines
		For Each b In buttons
			lines.Items.Add(b)
		Next
		Return lines
	End Function
End Class
