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
	' True  -> a big button (AddBigButton)
	' False -> a small button (AddSmallButton)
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
	''' Rearranges Group.Items based on Members and LayoutMode.
	''' </summary>
	Public Sub Arrange(mode As RibbonLayoutMode)
		If Group Is Nothing Then Exit Sub
		' Clearing first makes each call rebuild the group instead of appending. A mode not
		' handled below leaves the group empty.
		Group.Items.Clear()
		' Collect all containers + buttons (buttons only, no Lines)
		Dim bigButtons = Members.Where(Function(m) m.Key).Select(Function(m) m.Value.Inner).ToArray
		Dim smallButtons = Members.Where(Function(m) Not m.Key).Select(Function(m) m.Value.Inner).ToList
		' Now arrange by layout
		Select Case mode
			' With 2 right and 3 left buttons this gives one Lines holding both right buttons,
			' then three single-button Lines.
			Case RibbonLayoutMode.ClassicOffice
				' First all the big ones
				If bigButtons.Length > 0 Then
					Group.Items.Add(MakeLines(bigButtons))
				End If
				' Then the small ones, each in a new Line (single column)
				For Each b In smallButtons
					Group.Items.Add(MakeLines({b}))
				Next
			Case RibbonLayoutMode.SameLine
				Group.Items.Add(MakeLines(bigButtons.Concat(smallButtons).ToArray))

			Case RibbonLayoutMode.EqualWidth
				' Gives the same single Lines as SameLine.
				Group.Items.Add(MakeLines(bigButtons.Concat(smallButtons).ToArray))
			Case RibbonLayoutMode.Grid2xN
				Dim all = bigButtons.Concat(smallButtons).ToArray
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
