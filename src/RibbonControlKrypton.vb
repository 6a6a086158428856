Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports Krypton.Ribbon
Imports Krypton.Toolkit

''' <summary>
''' Wraps KryptonRibbon behind a small builder API: AddTab, AddGroup and the Add*Button calls
''' record wrappers in _tabs, FinalizeLayout then arranges every group, and RefreshTheme redraws
''' all glyph icons in the current accent colour.
''' </summary>
Public Class RibbonControl
    Inherits KryptonRibbon

    Private ReadOnly _tabs As New List(Of RibbonTab)
    ''' <summary>
    ''' Header buttons are kept apart from tab buttons so that RefreshTheme can redraw their
    ''' icons too.
    ''' </summary>
    Private ReadOnly _headerSpecs As New List(Of ButtonSpecAny)
    Private _layoutMode As RibbonLayoutMode = RibbonLayoutMode.ClassicOffice
    ''' <summary>
    ''' Only FinalizeLayout reads this, so it must be set before that call to take effect.
    ''' </summary>
    Public Sub SetLayoutMode(m As RibbonLayoutMode)
        Me._layoutMode = m
    End Sub



    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)

        ' Any failure while hiding the application button is ignored, so construction still
        ' succeeds.
        Try
            Me.RibbonFileAppButton.AppButtonVisible = False
        Catch
        End Try


        ' Sets the palette before any tabs or buttons are added.
        ThemeManager.ApplyGlobalPalette()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Outside keyboard mode the two toggle shortcuts are reported as handled, so the base
        ' ribbon never receives them and cannot enter keyboard access through them; every
        ' other key, and every key once in keyboard mode, goes to the base.
        If Not Me.KeyboardMode Then
            If keyData = Me.RibbonShortcuts.ToggleKeyboardAccess1 OrElse
               keyData = Me.RibbonShortcuts.ToggleKeyboardAccess2 Then
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Public Function AddTab(title As String) As RibbonTab
        Dim krTab = New KryptonRibbonTab() With {.Text = title}
        ' Tabs keep their AddTab order in _tabs, and SelectTab indexes by that order.
        Me.RibbonTabs.Add(krTab)
        Dim tab = New RibbonTab(krTab)
        Me._tabs.Add(tab)
        Return tab
    End Function

    Public Function AddGroup(tab As RibbonTab, caption As String) As RibbonGroup
        Dim krGroup = New KryptonRibbonGroup() With {.TextLine1 = caption}
        ' Each group gets exactly one lines container, created together with the group.
        Dim krGroupLines = New KryptonRibbonGroupLines()
        krGroup.Items.Add(krGroupLines)
        tab.Tab.Groups.Add(krGroup)
        Dim group = New RibbonGroup(tab, krGroup, krGroupLines)
        tab.Groups.Add(group)
        Return group
    End Function

    Public Function AddBigButton(group As RibbonGroup, text As String, glyph As Char, onClick As EventHandler) As RibbonButton
        Dim btn = CreateKryptonButton(text, glyph, onClick)
        ' True marks a large button; the button is only recorded here, in the group's Members
        ' and the tab's flat Buttons list, and FinalizeLayout later hands every group to
        ' Arrange.
        group.Members.Add(New KeyValuePair(Of Boolean, RibbonButton)(True, btn))
        group.Tab.Buttons.Add(btn)
        Return btn
    End Function

    Public Function AddSmallButton(group As RibbonGroup, text As String, glyph As Char, onClick As EventHandler) As RibbonButton
        Dim btn = CreateKryptonButton(text, glyph, onClick)
        ' False marks a small button; otherwise this is the same as AddBigButton.
        group.Members.Add(New KeyValuePair(Of Boolean, RibbonButton)(False, btn))
        group.Tab.Buttons.Add(btn)
        Return btn
    End Function

    ''' <summary>
    ''' Returns the ButtonSpecAny as Object so callers can pass it back to SetButtonTip.
    ''' </summary>
    Public Function AddHeaderButton(text As String, glyph As Char, onClick As EventHandler) As Object
        Dim spec = New ButtonSpecAny() With {.Text = text, .ToolTipTitle = text}
        spec.Image = IconHelper.Create(glyph, 16, ThemeManager.GetColors().MenuIconAccent, 0.7F)
        ' RefreshTheme redraws the icon from the glyph kept in Tag.
        spec.Tag = glyph
        If onClick IsNot Nothing Then
            AddHandler spec.Click, onClick
        End If
        Me.ButtonSpecs.Add(spec)
        Me._headerSpecs.Add(spec)
        Return spec
    End Function

    Public Sub AttachDropDown(button As RibbonButton, menu As ContextMenuStrip, Optional wholeButton As Boolean = False)
        If button Is Nothing OrElse button.Inner Is Nothing OrElse menu Is Nothing Then Return
        button.Inner.ContextMenuStrip = menu
        ' When wholeButton is True the whole button opens the menu; when False the button is
        ' split into a click part and an arrow part.
        button.Inner.ButtonType = If(wholeButton, GroupButtonType.DropDown, GroupButtonType.Split)
        ' The menu opens at the mouse pointer's screen position.
        AddHandler button.Inner.DropDown, Sub(s, ea) menu.Show(MousePosition)
    End Sub

    Public Sub SetButtonTip(ctrl As Object, text As String)
        ' Empty text is ignored rather than clearing an existing tip.
        If ctrl Is Nothing OrElse String.IsNullOrEmpty(text) Then Return
        If TypeOf ctrl Is RibbonButton Then
            With DirectCast(ctrl, RibbonButton).Inner
                ' The second text line and the description are cleared, which leaves the
                ' heading as the only tip text.
                .TextLine2 = ""
                .ToolTipValues.EnableToolTips = True
                .ToolTipValues.Heading = text
                .ToolTipValues.Description = ""
            End With
        ElseIf TypeOf ctrl Is ButtonSpecAny Then
            DirectCast(ctrl, ButtonSpecAny).ToolTipTitle = text
        End If
    End Sub

    Public Sub SetButtonGlyph(btn As RibbonButton, glyph As Char)
        If btn Is Nothing OrElse btn.Inner Is Nothing Then Return
        ' Updating Tag makes later theme refreshes draw the new glyph instead of the old one.
        btn.Inner.Tag = glyph
        ' The old images are disposed before they are replaced; the large image is 32 px and
        ' the small one 16 px.
        If btn.Inner.ImageLarge IsNot Nothing Then btn.Inner.ImageLarge.Dispose()
        If btn.Inner.ImageSmall IsNot Nothing Then btn.Inner.ImageSmall.Dispose()
        btn.Inner.ImageLarge = IconHelper.Create(glyph, 32, ThemeManager.GetColors().MenuIconAccent, 0.7F)
        btn.Inner.ImageSmall = IconHelper.Create(glyph, 16, ThemeManager.GetColors().MenuIconAccent, 0.7F)
    End Sub
    ''' <summary>
    ''' Call after all buttons are added; groups are arranged per tab, in creation order.
    ''' </summary>
    Public Sub FinalizeLayout()
        For Each tab As RibbonTab In Me._tabs
            For Each group In tab.Groups
                group.Arrange(Me._layoutMode)
            Next
        Next
    End Sub

    Public Sub SelectTab(index As Integer)
        ' Out-of-range indexes are silently ignored.
        If index >= 0 AndAlso index < Me._tabs.Count Then
            Me.SelectedTab = Me._tabs(index).Tab
        End If
    End Sub

    Public Sub RefreshTheme()
        ThemeManager.ApplyGlobalPalette()
        Dim th = ThemeManager.GetColors()
        For Each tab As RibbonTab In Me._tabs
            For Each btn In tab.Buttons
                ' Only buttons whose Tag still holds a Char are redrawn; a button with any
                ' other Tag keeps its current images.
                If btn.Inner.Tag IsNot Nothing AndAlso TypeOf btn.Inner.Tag Is Char Then
                    Dim glyph = CChar(btn.Inner.Tag)
                    If btn.Inner.ImageLarge IsNot Nothing Then btn.Inner.ImageLarge.Dispose()
                    If btn.Inner.ImageSmall IsNot Nothing Then btn.Inner.ImageSmall.Dispose()
                    btn.Inner.ImageLarge = IconHelper.Create(glyph, 32, th.MenuIconAccent, 0.7F)
                    btn.Inner.ImageSmall = IconHelper.Create(glyph, 16, th.MenuIconAccent, 0.7F)
                End If
            Next
        Next
        For Each spec In Me._headerSpecs
            If spec.Tag IsNot Nothing AndAlso TypeOf spec.Tag Is Char Then
                If spec.Image IsNot Nothing Then spec.Image.Dispose()
                spec.Image = IconHelper.Create(CChar(spec.Tag), 16, th.MenuIconAccent, 0.7F)
            End If
        Next
    End Sub

    Private Function CreateKryptonButton(text As String, glyph As Char, onClick As EventHandler) As RibbonButton
        Dim th = ThemeManager.GetColors()
        Dim btn = New KryptonRibbonGroupButton()
        btn.TextLine1 = text
        btn.Tag = glyph
        btn.ImageLarge = IconHelper.Create(glyph, 32, th.MenuIconAccent, 0.7F)
        btn.ImageSmall = IconHelper.Create(glyph, 16, th.MenuIconAccent, 0.7F)
        ' Starts as a plain push button; AttachDropDown may change the type later.
        btn.ButtonType = GroupButtonType.Push
        If onClick IsNot Nothing Then
            AddHandler btn.Click, onClick
        End If
        Return New RibbonButton(btn)
    End Function
End Class

''' <summary>
''' Pairs a Krypton tab with its wrapper groups and a flat list of all its buttons, which
''' RefreshTheme walks without going through the groups.
''' </summary>
Public Class RibbonTab
    Public ReadOnly Tab As KryptonRibbonTab
    Public ReadOnly Buttons As New List(Of RibbonButton)
    Public ReadOnly Groups As New List(Of RibbonGroup)

    Public Sub New(tab As KryptonRibbonTab)
        Me.Tab = tab
    End Sub
End Class
