Imports fenriZa.ThemeManager
Public Class ThemeCustomForm

    ' Current editable colours
    Private _formBack As Color
    Private _controlBack As Color
    Private _controlFore As Color
    Private _accent As Color
    Private _gridBack As Color
    Private _gridFore As Color
    Private _menuBack As Color
    Private _menuFore As Color
    Private _menuIconColor As Color

    ' Result - built from the current colours, readable after OK
    Public ReadOnly Property ResultColors As ThemeColors
        Get
            ' The value is rebuilt from the nine fields on every read, so it reflects whatever is
            ' selected when it is read, whatever the dialog result.
            Return BuildThemeColors()
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run before LoadFromCurrentTheme, because loading paints the swatch
    ''' buttons and preview controls it creates.
    ''' </summary>
    Sub New()
        InitializeComponent()
        LoadFromCurrentTheme()
        ' The hover helper receives the white base theme's colours and the swatch buttons as Name
        ' strings. Renaming one of these buttons in the designer must be matched in this list.
        ControlHoverHelper.ApplyHover(Me, GetBaseColors("Office2010White"),
        "_btnFormBack", "_btnControlBack", "_btnControlFore",
                "_btnAccent", "_btnGridBack", "_btnGridFore",
          "_btnMenuBack", "_btnMenuFore", "_btnMenuIconColor", "_btnPreviewAccent")
    End Sub


    ' Colour button click - open color dialog
    Private Sub ColorButton_Click(sender As Object, e As EventArgs) _
Handles _btnFormBack.Click, _btnControlBack.Click,
        _btnControlFore.Click, _btnAccent.Click,
        _btnGridBack.Click, _btnGridFore.Click,
        _btnMenuBack.Click, _btnMenuFore.Click,
        _btnMenuIconColor.Click

        ' Dispatches on the identity of the clicked swatch button and passes its backing field
        ' ByRef, so PickColour writes the new colour straight into that field. A button added to
        ' the Handles list without a branch here would do nothing.
        If sender Is _btnFormBack Then
            PickColour(_btnFormBack, _formBack)
        ElseIf sender Is _btnControlBack Then
            PickColour(_btnControlBack, _controlBack)
        ElseIf sender Is _btnControlFore Then
            PickColour(_btnControlFore, _controlFore)
        ElseIf sender Is _btnAccent Then
            PickColour(_btnAccent, _accent)
        ElseIf sender Is _btnGridBack Then
            PickColour(_btnGridBack, _gridBack)
        ElseIf sender Is _btnGridFore Then
            PickColour(_btnGridFore, _gridFore)
        ElseIf sender Is _btnMenuBack Then
            PickColour(_btnMenuBack, _menuBack)
        ElseIf sender Is _btnMenuFore Then
            PickColour(_btnMenuFore, _menuFore)
        ElseIf sender Is _btnMenuIconColor Then
            PickColour(_btnMenuIconColor, _menuIconColor)
        End If
    End Sub

    ' Reset buttons - reload from chosen base theme
    Private Sub ResetButton_Click(sender As Object, e As EventArgs) _
     Handles btnResetWhite.Click, btnResetDark.Click,
           btnResetColorful.Click, btnResetColorfulGreen.Click,
          btnResetColorfulBlue.Click

        ' Each reset button maps to one base theme name given to ThemeManager.GetBaseColors. The
        ' whole set of nine editable colours is replaced, so earlier picks are discarded.
        If sender Is btnResetWhite Then
            LoadFromBaseTheme("Office2010White")
        ElseIf sender Is btnResetDark Then
            LoadFromBaseTheme("Office2010Black")
        ElseIf sender Is btnResetColorful Then
            LoadFromBaseTheme("SparklePurple")
        ElseIf sender Is btnResetColorfulGreen Then
            LoadFromBaseTheme("SparkleOrange")
        ElseIf sender Is btnResetColorfulBlue Then
            LoadFromBaseTheme("SparkleBlue")
        End If
    End Sub

    ''' <summary>
    ''' current is ByRef, so on OK the caller's field is overwritten. On Cancel the field, the
    ''' button and the preview stay unchanged. A new ColorDialog is created and disposed per click,
    ''' seeded with the existing colour.
    ''' </summary>
    Private Sub PickColour(btn As Button, ByRef current As Color)
        Using dlg As New ColorDialog()
            dlg.Color = current
            dlg.FullOpen = True
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                current = dlg.Color
                btn.BackColor = current
                ' Same contrast rule as SetButtonColour, so a swatch's text stays readable on its
                ' own colour.
                btn.ForeColor = If(IsLight(current), Color.Black, Color.White)
                UpdatePreview()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Uses a weighted brightness with green counted most, and a threshold of 128. Pure red
    ''' (255,0,0) gives about 76, so it is dark and gets white text. Yellow (255,255,0) gives about
    ''' 226, so it is light and gets black text.
    ''' </summary>
    Private Function IsLight(c As Color) As Boolean
        Return (c.R * 0.299 + c.G * 0.587 + c.B * 0.114) > 128
    End Function

    Private Sub LoadFromCurrentTheme()
        Dim cc = ThemeManager.GetColors()
        _formBack = cc.FormBack
        _controlBack = cc.ControlBack
        _controlFore = cc.ControlFore
        _accent = cc.Accent
        _gridBack = cc.GridBack
        _gridFore = cc.GridFore
        _menuBack = cc.MenuBack
        _menuFore = cc.MenuFore
        ' The one editable icon colour is taken from MenuIconAccent; BuildThemeColors later writes
        ' it to both icon fields.
        _menuIconColor = If(cc.MenuIconAccent = cc.MenuIconNeutral, cc.MenuIconAccent, cc.MenuIconAccent)

        ApplyColoursToButtons()
        UpdatePreview()
    End Sub

    Private Sub LoadFromBaseTheme(theme As String)
        Dim base = ThemeManager.GetBaseColors(theme)
        _formBack = base.FormBack
        _controlBack = base.ControlBack
        _controlFore = base.ControlFore
        _accent = base.Accent
        _gridBack = base.GridBack
        _gridFore = base.GridFore
        _menuBack = base.MenuBack
        _menuFore = base.MenuFore
        ' Base themes also seed the icon colour from MenuIconAccent, matching
        ' LoadFromCurrentTheme.
        _menuIconColor = base.MenuIconAccent
        ApplyColoursToButtons()
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Keeps every swatch in step with its field after a bulk load; single picks repaint only their
    ''' own swatch.
    ''' </summary>
    Private Sub ApplyColoursToButtons()
        SetButtonColour(_btnFormBack, _formBack)
        SetButtonColour(_btnControlBack, _controlBack)
        SetButtonColour(_btnControlFore, _controlFore)
        SetButtonColour(_btnAccent, _accent)
        SetButtonColour(_btnGridBack, _gridBack)
        SetButtonColour(_btnGridFore, _gridFore)
        SetButtonColour(_btnMenuBack, _menuBack)
        SetButtonColour(_btnMenuFore, _menuFore)
        SetButtonColour(_btnMenuIconColor, _menuIconColor)
    End Sub

    Private Sub SetButtonColour(btn As Button, c As Color)
        btn.BackColor = c
        btn.ForeColor = If(IsLight(c), Color.Black, Color.White)
    End Sub

    ' Live preview update
    Private Sub UpdatePreview()
        _pnlPreview.BackColor = _formBack
        _lblPreviewTitle.ForeColor = _controlFore
        _lblPreviewBody.ForeColor = _controlFore

        _btnPreviewAccent.BackColor = _accent
        _btnPreviewAccent.ForeColor = If(IsLight(_accent), Color.Black, Color.White)

        _pnlPreviewGrid.BackColor = _gridBack

        ' Update header and rows in preview grid
        If _pnlPreviewGrid.Controls.Count > 0 Then
            ' Grid children are read by name: InitializeComponent adds them last-docked first, so
            ' the header sits on top of the two rows. The Count checks only guard against missing
            ' children.
            ' The header uses the control colours, matching GridHeaderBack and GridHeaderFore in
            ' BuildThemeColors.
            pnlHeader.BackColor = _controlBack
            If pnlHeader.Controls.Count > 0 Then
                CType(pnlHeader.Controls(0), Label).ForeColor = _controlFore
            End If
        End If
        If _pnlPreviewGrid.Controls.Count > 1 Then
            lblRow.ForeColor = _gridFore
        End If
        If _pnlPreviewGrid.Controls.Count > 2 Then
            ' The second row shows the alternate-row look: control background with grid text, as
            ' GridAltRow gets _controlBack.
            lblRow2.BackColor = _controlBack
            lblRow2.ForeColor = _gridFore
        End If
    End Sub

    ''' <summary>
    ''' Expands the nine picked colours into the full ThemeColors set. Every other field is copied
    ''' from one of them or derived through ControlPaint shading, so the user never edits those
    ''' directly.
    ''' </summary>
    Private Function BuildThemeColors() As ThemeColors
        Dim c = New ThemeColors()
        c.FormBack = _formBack
        c.ControlBack = _controlBack
        c.ControlFore = _controlFore
        c.Accent = _accent
        ' Every text colour drawn on the accent (AccentFore, GridSelectionFore, StatusFore) uses
        ' the same black-or-white IsLight rule.
        c.AccentFore = If(IsLight(_accent), Color.Black, Color.White)
        c.GridBack = _gridBack
        c.GridFore = _gridFore
        c.GridHeaderBack = _controlBack
        c.GridHeaderFore = _controlFore
        c.GridSelectionBack = _accent
        c.GridSelectionFore = If(IsLight(_accent), Color.Black, Color.White)
        c.GridBorderColor = ControlPaint.Dark(_controlBack, 0.1F)
        c.GridAltRow = _controlBack
        c.MenuBack = _menuBack
        c.MenuFore = _menuFore
        c.MenuHighlight = ControlPaint.Dark(_menuBack, 0.1F)
        c.MenuBorder = ControlPaint.Dark(_menuBack, 0.3F)
        c.StatusBack = _accent
        c.StatusFore = If(IsLight(_accent), Color.Black, Color.White)
        ' A light control background gives pure white text boxes. A dark one such as (45,45,48),
        ' which scores about 45, gets a slightly lightened shade instead.
        c.TextBoxBack = If(IsLight(_controlBack), Color.White, ControlPaint.Light(_controlBack, 0.05F))
        c.TextBoxFore = _controlFore
        c.TextBoxBorder = ControlPaint.Dark(_controlBack, 0.2F)
        c.LabelFore = _controlFore
        c.SecondaryFore = ControlPaint.Dark(_controlFore, 0.3F)
        c.ButtonBack = _controlBack
        c.ButtonFore = _controlFore
        c.PopupBack = _formBack
        c.PopupBorder = ControlPaint.Dark(_formBack, 0.2F)
        c.PopupSelected = ControlPaint.Dark(_accent, 0.1F)
        c.SeparatorColor = ControlPaint.Light(_menuBack, 0.3F)
        c.PanelBack = _formBack
        c.GroupBoxFore = _accent
        c.StrengthBarBack = ControlPaint.Dark(_formBack, 0.05F)
        c.MenuIconAccent = _menuIconColor
        ' Both icon fields get the single picked colour, so the accent and neutral icon colours
        ' never differ in a result from this dialog.
        c.MenuIconNeutral = _menuIconColor

        Return c
    End Function

End Class
