Public Module ControlHoverHelper
    ''' <summary>
    ''' Hover flag per wired text box. RefreshTxt reads it together with the focus flag, so
    ''' ApplyToControl gives every text box an entry here before any of its events can fire.
    ''' </summary>
    Private ReadOnly _hoverStates As New Dictionary(Of Control, Boolean)
    ''' <summary>
    ''' Focus flag per text box, set by Enter and cleared by Leave. A text box stays highlighted
    ''' while either flag is true.
    ''' </summary>
    Private ReadOnly _focusStates As New Dictionary(Of Control, Boolean)

    ''' <summary>
    ''' With no custom palette, colors are looked up from ThemeManager each time an event fires, so
    ''' a theme switch after wiring shows on the next hover without rewiring.
    ''' </summary>
    Public Sub ApplyHover(parent As Control, Optional customColors As ThemeColors = Nothing)
        ApplyHoverInternal(parent, Resolve(customColors), Nothing)
    End Sub

    ''' <summary>
    ''' Skip names are matched against Control.Name ignoring case, and colors always come from the
    ''' live theme palette.
    ''' </summary>
    Public Sub ApplyHover(parent As Control, ParamArray skipNames() As String)
        ApplyHoverInternal(parent, AddressOf DynamicPalette, ToSkip(skipNames))
    End Sub

    ''' <summary>
    ''' A skipped container is not walked, so its children are left unwired as well.
    ''' </summary>
    Public Sub ApplyHover(parent As Control, customColors As ThemeColors, ParamArray skipNames() As String)
        ApplyHoverInternal(parent, Resolve(customColors), ToSkip(skipNames))
    End Sub

    ''' <summary>
    ''' Returns a function rather than colors so handlers get colors when the event fires. A custom
    ''' palette is captured once and the same instance is returned every time.
    ''' </summary>
    Private Function Resolve(custom As ThemeColors) As Func(Of ThemeColors)
        If custom IsNot Nothing Then Return Function() custom
        Return AddressOf DynamicPalette
    End Function

    Private Function DynamicPalette() As ThemeColors
        Return ThemeManager.GetColors()
    End Function

    ''' <summary>
    ''' A null or empty array gives a set that skips nothing.
    ''' </summary>
    Private Function ToSkip(skipNames() As String) As HashSet(Of String)
        If skipNames Is Nothing Then Return New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Return New HashSet(Of String)(skipNames, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The parent itself is never wired; only its descendants are.
    ''' </summary>
    Private Sub ApplyHoverInternal(parent As Control, resolve As Func(Of ThemeColors), skip As HashSet(Of String))
        For Each ctrl As Control In parent.Controls
            ApplyToControl(ctrl, resolve, skip)
        Next
    End Sub

    Private Sub ApplyToControl(ctrl As Control, resolve As Func(Of ThemeColors), skip As HashSet(Of String))
        ' The skip test comes before both the type checks and the recursion, so a skipped name
        ' prunes the whole subtree beneath it.
        If skip IsNot Nothing AndAlso skip.Contains(ctrl.Name) Then Return
        If TypeOf ctrl Is Button Then
            Dim btn = DirectCast(ctrl, Button)
            AddHandler btn.MouseEnter, Sub()
                                           Dim c = resolve()
                                           ' The hover background is the palette button color
                                           ' lightened by 15%. Leave restores whatever the palette
                                           ' holds at that moment.
                                           btn.BackColor = ControlPaint.Light(c.ButtonBack, 0.15F)
                                           btn.ForeColor = c.ButtonFore
                                       End Sub
            AddHandler btn.MouseLeave, Sub()
                                           Dim c = resolve()
                                           btn.BackColor = c.ButtonBack
                                           btn.ForeColor = c.ButtonFore
                                       End Sub
        ElseIf TypeOf ctrl Is TextBox Then
            Dim txt = DirectCast(ctrl, TextBox)
            ' Both flags are seeded false so the dictionary reads in RefreshTxt find a key. Wiring
            ' the same box again also resets its flags.
            _hoverStates(txt) = False
            _focusStates(txt) = False
            ' Both flags go when the box is disposed, so a closed dialog is not kept alive here.
            AddHandler txt.Disposed, Sub()
                                         _hoverStates.Remove(txt)
                                         _focusStates.Remove(txt)
                                     End Sub
            AddHandler txt.MouseEnter, Sub()
                                           _hoverStates(txt) = True
                                           RefreshTxt(txt, resolve())
                                       End Sub
            AddHandler txt.MouseLeave, Sub()
                                           _hoverStates(txt) = False
                                           RefreshTxt(txt, resolve())
                                       End Sub
            ' Keyboard focus is tracked apart from the mouse, so moving the pointer away from a
            ' focused box keeps the highlight until focus leaves.
            AddHandler txt.Enter, Sub()
                                      _focusStates(txt) = True
                                      RefreshTxt(txt, resolve())
                                  End Sub
            AddHandler txt.Leave, Sub()
                                      _focusStates(txt) = False
                                      RefreshTxt(txt, resolve())
                                  End Sub
        ElseIf TypeOf ctrl Is CheckBox Then
            Dim chk = DirectCast(ctrl, CheckBox)
            AddHandler chk.MouseEnter, Sub() chk.ForeColor = resolve().Accent
            AddHandler chk.MouseLeave, Sub() chk.ForeColor = resolve().ControlFore
        ElseIf TypeOf ctrl Is RadioButton Then
            Dim rdo = DirectCast(ctrl, RadioButton)
            AddHandler rdo.MouseEnter, Sub() rdo.ForeColor = resolve().Accent
            AddHandler rdo.MouseLeave, Sub() rdo.ForeColor = resolve().ControlFore
        ElseIf TypeOf ctrl Is LinkLabel Then
            Dim lk = DirectCast(ctrl, LinkLabel)
            Dim linkColor = lk.LinkColor
            AddHandler lk.MouseEnter, Sub() lk.LinkColor = resolve().Accent
            AddHandler lk.MouseLeave, Sub() lk.LinkColor = linkColor
        ElseIf TypeOf ctrl Is ListBox Then
            Dim lb = DirectCast(ctrl, ListBox)
            AddHandler lb.MouseEnter, Sub() lb.BackColor = ControlPaint.Light(resolve().GridSelectionBack, 0.7F)
            AddHandler lb.MouseLeave, Sub() lb.BackColor = resolve().GridBack
        ElseIf TypeOf ctrl Is DataGridView Then
            Dim dgv = DirectCast(ctrl, DataGridView)
            ' The grid's Tag holds the hovered row index, with -1 meaning none. Any Tag that is
            ' missing or does not parse as an integer is replaced with -1.
            AddHandler dgv.CellMouseMove, Sub(s, e)
                                              Dim grid = DirectCast(s, DataGridView)
                                              If e.RowIndex >= 0 Then
                                                  Dim parsed As Integer
                                                  If grid.Tag Is Nothing OrElse Not Integer.TryParse(grid.Tag?.ToString(), parsed) Then grid.Tag = -1
                                                  Dim prev As Integer = CInt(grid.Tag)
                                                  ' Rows are repainted only when the hovered row
                                                  ' changes. Moving from row 3 to row 4 invalidates
                                                  ' rows 3 and 4, while moving within row 4 repaints
                                                  ' nothing. The bounds checks cover rows removed
                                                  ' since the last move.
                                                  If e.RowIndex <> prev Then
                                                      If prev >= 0 AndAlso prev < grid.Rows.Count Then grid.InvalidateRow(prev)
                                                      grid.Tag = e.RowIndex
                                                      If e.RowIndex < grid.Rows.Count Then grid.InvalidateRow(e.RowIndex)
                                                  End If
                                              End If
                                          End Sub
            ' Resetting Tag to -1 and repainting the last hovered row removes the tint when the
            ' pointer leaves the grid.
            AddHandler dgv.MouseLeave, Sub(s, e)
                                           Dim grid = DirectCast(s, DataGridView)
                                           Dim prev As Integer = CInt(grid.Tag)
                                           grid.Tag = -1
                                           If prev >= 0 AndAlso prev < grid.Rows.Count Then grid.InvalidateRow(prev)
                                       End Sub
            AddHandler dgv.CellPainting, Sub(s, e)
                                             If e.RowIndex >= 0 Then
                                                 Dim grid = DirectCast(s, DataGridView)
                                                 Dim hoverRow As Integer = If(grid.Tag Is Nothing, -1, CInt(grid.Tag))
                                                 ' Selected rows keep their normal selection
                                                 ' painting; only an unselected hovered row gets the
                                                 ' tint.
                                                 If e.RowIndex = hoverRow AndAlso Not grid.Rows(e.RowIndex).Selected Then
                                                     ' The background is painted first, then the
                                                     ' 70%-lightened selection color over the cell, then
                                                     ' the content. Handled stops the default painting
                                                     ' from covering the tint.
                                                     e.PaintBackground(e.ClipBounds, True)
                                                     Dim c = resolve()
                                                     Using br As New SolidBrush(ControlPaint.Light(c.GridSelectionBack, 0.7F))
                                                         e.Graphics.FillRectangle(br, e.CellBounds)
                                                     End Using
                                                     e.PaintContent(e.ClipBounds)
                                                     e.Handled = True
                                                 End If
                                             End If
                                         End Sub
        End If
        ' Recursion runs for every control, including the typed ones, so controls nested in panels
        ' or group boxes are reached too.
        If ctrl.HasChildren Then
            For Each ctl As Control In ctrl.Controls
                ApplyToControl(ctl, resolve, skip)
            Next
        End If
    End Sub

    Private Sub RefreshTxt(txt As TextBox, c As ThemeColors)
        ' While the box is hovered or focused, its background is the border color lightened by
        ' 40%; otherwise it is the plain text box background.
        txt.BackColor =
            If(_hoverStates(txt) OrElse _focusStates(txt),
            ControlPaint.Light(c.TextBoxBorder, 0.4F),
            c.TextBoxBack)
    End Sub
    
    ''' <summary>
    ''' Drops every stored flag for all text boxes. It detaches no event handlers.
    ''' </summary>
    Public Sub ResetHoverStates()
        _hoverStates.Clear()
        _focusStates.Clear()
    End Sub
End Module
