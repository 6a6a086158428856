' Stand-in for the Krypton ribbon (Krypton.Ribbon), written for this project: a control that paints
' the tab row with the header buttons, and the selected tab's groups with their buttons.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports Krypton.Toolkit

Namespace Krypton.Ribbon

    ''' <summary>
    ''' Lays itself out again on every paint and mouse event from RibbonTabs and the selected tab's
    ''' Group.Items and Lines.Items, so any change there shows at once. Colours come from
    ''' KryptonManager.CurrentGlobalPalette.
    ''' </summary>
    Public Class KryptonRibbon
        Inherits Control
        Implements ISupportInitialize

        Private Const TabH As Integer = 26
        Private Const CapH As Integer = 18

        Public ReadOnly RibbonTabs As KryptonRibbonCollection(Of KryptonRibbonTab)
        Public ReadOnly ButtonSpecs As New List(Of ButtonSpecAny)
        ''' <summary>
        ''' Nothing in this stub draws an application button, so AppButtonVisible has no effect
        ''' here, unlike Krypton, whose ribbon shows the application button while that flag is True.
        ''' </summary>
        Public ReadOnly Property RibbonFileAppButton As New RibbonAppButton
        ''' <summary>
        ''' This stub only stores these keys and never reads them, whereas Krypton uses them to
        ''' toggle the ribbon's keyboard access mode.
        ''' </summary>
        Public ReadOnly Property RibbonShortcuts As New RibbonShortcuts
        ''' <summary>
        ''' This stub only stores the value and draws no quick access toolbar, while Krypton places
        ''' that toolbar above or below the ribbon, or hides it, by this setting.
        ''' </summary>
        Public Property QATLocation As QATLocation
        ''' <summary>The stand-in has no keyboard access mode, so this stays False.</summary>
        Public ReadOnly Property KeyboardMode As Boolean
        Private _selected As KryptonRibbonTab
        Private ReadOnly _tip As New ToolTip()
        Private _hot, _pressed As Part

        ''' <summary>
        ''' One laid-out piece: a tab, a header ButtonSpecAny, a group frame or a button. Arrow is
        ''' the part of a Split button that raises DropDown.
        ''' </summary>
        Private Class Part
            Public Rect, Arrow As Rectangle
            Public Item As Object
            Public Large, Bare As Boolean
        End Class

        Public Sub New()
            RibbonTabs = New KryptonRibbonCollection(Of KryptonRibbonTab)(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Dock = DockStyle.Top
            Height = 126
        End Sub

        ''' <summary>Nothing shows the first tab.</summary>
        Public Property SelectedTab As KryptonRibbonTab
            Get
                Return _selected
            End Get
            Set(value As KryptonRibbonTab)
                _selected = value
                Invalidate()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function TextW(s As String) As Integer
            Return If(String.IsNullOrEmpty(s), 0, TextRenderer.MeasureText(s, Font).Width)
        End Function

        ''' <summary>
        ''' The two text lines of a large button: TextLine1 is split at its middle space when
        ''' TextLine2 is empty, as long labels would make the button very wide.
        ''' </summary>
        Private Shared Function Lines(b As KryptonRibbonGroupButton) As String()
            Dim t1 = If(b.TextLine1, ""), t2 = If(b.TextLine2, "")
            If t2 = "" AndAlso t1.Contains(" ") Then
                Dim best = -1
                For i = 0 To t1.Length - 1
                    If t1(i) = " "c AndAlso (best < 0 OrElse Math.Abs(i - t1.Length \ 2) < Math.Abs(best - t1.Length \ 2)) Then best = i
                Next
                Return {t1.Substring(0, best), t1.Substring(best + 1)}
            End If
            Return {t1, t2}
        End Function

        ''' <summary>
        ''' Lays out everything. Buttons are large first; when the groups do not fit the width, a
        ''' Lines with two or more buttons shows them small, stacked three high, and if that is still
        ''' too wide, the small buttons lose their text group by group from the right.
        ''' </summary>
        Private Function LayOutParts() As List(Of Part)
            Dim parts As New List(Of Part)
            Dim x = 4
            For Each t In RibbonTabs
                Dim w = TextW(t.Text) + 20
                parts.Add(New Part With {.Rect = New Rectangle(x, 3, w, TabH - 3), .Item = t})
                x += w
            Next
            Dim rx = Width - 4
            For i = ButtonSpecs.Count - 1 To 0 Step -1
                Dim w = TextW(ButtonSpecs(i).Text) + 26
                rx -= w
                parts.Add(New Part With {.Rect = New Rectangle(rx, 3, w, TabH - 5), .Item = ButtonSpecs(i)})
                rx -= 2
            Next
            Dim tab = If(_selected, RibbonTabs.FirstOrDefault())
            If tab Is Nothing Then Return parts
            Dim n = tab.Groups.Count
            ' When the groups are too wide, this stub shrinks the buttons and drops their text,
            ' while Krypton collapses the groups into single buttons instead.
            For level = 0 To n + 1
                Dim groupParts As New List(Of Part)
                Dim gx = 3, top = TabH + 3, bottom = Height - 3 - CapH
                For gi = 0 To n - 1
                    Dim g = tab.Groups(gi), bare = gi >= n - level + 1
                    Dim cx = gx + 4
                    For Each ln In g.Items
                        Dim vis = ln.Items.Where(Function(b) b.Visible).ToList()
                        If level = 0 OrElse vis.Count < 2 Then
                            For Each b In vis
                                Dim w = Math.Max(44, Lines(b).Max(Function(s) TextW(s)) + 10)
                                Dim p As New Part With {.Rect = New Rectangle(cx, top, w, bottom - top), .Item = b, .Large = True}
                                If b.ButtonType = GroupButtonType.Split Then p.Arrow = Rectangle.FromLTRB(cx, top + 40, cx + w, bottom)
                                groupParts.Add(p)
                                cx += w + 2
                            Next
                        Else
                            For c = 0 To vis.Count - 1 Step 3
                                Dim col = vis.Skip(c).Take(3).ToList()
                                Dim w = col.Max(Function(b) If(bare, 0, TextW(b.TextLine1) + 6) + If(b.ButtonType = GroupButtonType.Push, 0, 14)) + 24
                                For r = 0 To col.Count - 1
                                    Dim p As New Part With {.Rect = New Rectangle(cx, top + 2 + r * 24, w, 22), .Item = col(r), .Bare = bare}
                                    If col(r).ButtonType = GroupButtonType.Split Then p.Arrow = Rectangle.FromLTRB(cx + w - 14, p.Rect.Top, cx + w, p.Rect.Bottom)
                                    groupParts.Add(p)
                                Next
                                cx += w + 2
                            Next
                        End If
                    Next
                    Dim gw = Math.Max(cx + 2 - gx, TextW(g.TextLine1) + 12)
                    groupParts.Add(New Part With {.Rect = New Rectangle(gx, top - 1, gw, Height - 3 - top), .Item = g})
                    gx += gw + 3
                Next
                If gx <= Width OrElse level = n + 1 Then
                    parts.AddRange(groupParts)
                    Exit For
                End If
            Next
            Return parts
        End Function

        Private Function HitTest(pt As Point) As Part
            Return LayOutParts().FirstOrDefault(Function(p) p.Rect.Contains(pt) AndAlso Not TypeOf p.Item Is KryptonRibbonGroup AndAlso
                                               Not (TypeOf p.Item Is KryptonRibbonGroupButton AndAlso Not DirectCast(p.Item, KryptonRibbonGroupButton).Enabled))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim pal = KryptonManager.CurrentGlobalPalette
            Dim g = e.Graphics
            Dim tab = If(_selected, RibbonTabs.FirstOrDefault())
            Dim border As New Pen(pal.GetBorderColor1(PaletteBorderStyle.SeparatorHighProfile, PaletteState.Normal))
            g.Clear(pal.FormBack)
            Using back As New SolidBrush(pal.ControlBack)
                g.FillRectangle(back, 0, TabH, Width, Height - TabH)
            End Using
            g.DrawLine(border, 0, TabH, Width, TabH)
            For Each p In LayOutParts()
                Dim r = p.Rect
                Dim isHot = _hot IsNot Nothing AndAlso _hot.Item Is p.Item
                Dim isDown = isHot AndAlso _pressed IsNot Nothing AndAlso _pressed.Item Is p.Item
                If TypeOf p.Item Is KryptonRibbonTab Then
                    Dim t = DirectCast(p.Item, KryptonRibbonTab)
                    If t Is tab Then
                        Using back As New SolidBrush(pal.ControlBack)
                            g.FillRectangle(back, r.X, r.Y, r.Width, r.Height + 1)
                        End Using
                        g.DrawLines(border, {New Point(r.Left, r.Bottom), New Point(r.Left, r.Top), New Point(r.Right, r.Top), New Point(r.Right, r.Bottom)})
                    ElseIf isHot Then
                        FillHot(g, pal, r, False)
                    End If
                    TextRenderer.DrawText(g, t.Text, Font, r, pal.Text, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                ElseIf TypeOf p.Item Is ButtonSpecAny Then
                    Dim s = DirectCast(p.Item, ButtonSpecAny)
                    If isHot Then FillHot(g, pal, r, isDown)
                    If s.Image IsNot Nothing Then g.DrawImage(s.Image, r.X + 4, r.Y + (r.Height - 16) \ 2, 16, 16)
                    TextRenderer.DrawText(g, s.Text, Font, Rectangle.FromLTRB(r.X + 22, r.Y, r.Right, r.Bottom), pal.Text, TextFormatFlags.VerticalCenter)
                ElseIf TypeOf p.Item Is KryptonRibbonGroup Then
                    g.DrawLine(border, r.Right, r.Top + 2, r.Right, r.Bottom - 2)
                    TextRenderer.DrawText(g, DirectCast(p.Item, KryptonRibbonGroup).TextLine1, Font, Rectangle.FromLTRB(r.Left, r.Bottom - CapH, r.Right, r.Bottom),
                                          PaletteBase.Mix(pal.Text, pal.ControlBack, 0.35F), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Else
                    Dim b = DirectCast(p.Item, KryptonRibbonGroupButton)
                    Dim fore = If(b.Enabled, pal.Text, PaletteBase.Mix(pal.Text, pal.ControlBack, 0.6F))
                    If isHot Then FillHot(g, pal, r, isDown)
                    Dim img = If(p.Large, b.ImageLarge, b.ImageSmall)
                    Dim size = If(p.Large, 32, 16)
                    Dim ix = If(p.Large, r.X + (r.Width - 32) \ 2, r.X + 4), iy = If(p.Large, r.Y + 4, r.Y + 3)
                    If img IsNot Nothing Then
                        If b.Enabled Then
                            g.DrawImage(img, ix, iy, size, size)
                        Else
                            Using bmp As New Bitmap(img, size, size)
                                ControlPaint.DrawImageDisabled(g, bmp, ix, iy, pal.ControlBack)
                            End Using
                        End If
                    End If
                    Dim arrowAt As Point
                    If p.Large Then
                        Dim l = Lines(b)
                        For i = 0 To 1
                            TextRenderer.DrawText(g, l(i), Font, New Rectangle(r.X, r.Y + 40 + i * 16, r.Width, 16), fore, TextFormatFlags.HorizontalCenter)
                        Next
                        arrowAt = New Point(r.X + r.Width \ 2, r.Y + 74)
                    Else
                        If Not p.Bare Then TextRenderer.DrawText(g, b.TextLine1, Font, Rectangle.FromLTRB(r.X + 24, r.Y, r.Right, r.Bottom), fore, TextFormatFlags.VerticalCenter)
                        arrowAt = New Point(r.Right - 8, r.Y + 10)
                    End If
                    If b.ButtonType <> GroupButtonType.Push Then
                        Using br As New SolidBrush(fore)
                            g.FillPolygon(br, {New Point(arrowAt.X - 3, arrowAt.Y), New Point(arrowAt.X + 4, arrowAt.Y), New Point(arrowAt.X, arrowAt.Y + 4)})
                        End Using
                    End If
                End If
            Next
            border.Dispose()
        End Sub

        ''' <summary>Hover background, stronger while pressed, in the palette's accent.</summary>
        Private Shared Sub FillHot(g As Graphics, pal As PaletteBase, r As Rectangle, down As Boolean)
            Using br As New SolidBrush(PaletteBase.Mix(pal.ControlBack, pal.Accent, If(down, 0.5F, 0.25F)))
                g.FillRectangle(br, r)
            End Using
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim p = HitTest(e.Location)
            If If(p?.Item, Me) Is If(_hot?.Item, Me) Then Return
            _hot = p
            Invalidate()
            Dim tipText = ""
            If TypeOf p?.Item Is ButtonSpecAny Then
                tipText = DirectCast(p.Item, ButtonSpecAny).ToolTipTitle
            ElseIf TypeOf p?.Item Is KryptonRibbonGroupButton Then
                Dim v = DirectCast(p.Item, KryptonRibbonGroupButton).ToolTipValues
                If v.EnableToolTips Then tipText = (v.Heading & If(String.IsNullOrEmpty(v.Description), "", vbCrLf & v.Description))
            End If
            _tip.Hide(Me)
            If tipText <> "" Then _tip.Show(tipText, Me, e.X, e.Y + 22, 5000)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _hot = Nothing
            _pressed = Nothing
            _tip.Hide(Me)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then _pressed = HitTest(e.Location)
            Invalidate()
        End Sub

        ''' <summary>
        ''' A release over the pressed part acts: a tab is selected, a header button raises Click,
        ''' a DropDown button (or a Split button's arrow part) raises DropDown, any other button Click.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim p = HitTest(e.Location)
            Dim down = _pressed
            _pressed = Nothing
            _hot = Nothing
            _tip.Hide(Me)
            Invalidate()
            If p Is Nothing OrElse down Is Nothing OrElse p.Item IsNot down.Item Then Return
            If TypeOf p.Item Is KryptonRibbonTab Then
                SelectedTab = DirectCast(p.Item, KryptonRibbonTab)
            ElseIf TypeOf p.Item Is ButtonSpecAny Then
                DirectCast(p.Item, ButtonSpecAny).PerformClick()
            Else
                Dim b = DirectCast(p.Item, KryptonRibbonGroupButton)
                If b.ButtonType = GroupButtonType.DropDown OrElse p.Arrow.Contains(e.Location) Then
                    b.PerformDropDown()
                Else
                    b.PerformClick()
                End If
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
