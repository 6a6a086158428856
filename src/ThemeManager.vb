Imports Krypton.Toolkit

''' <summary>
''' Holds a single process-wide theme state in private fields. SetTheme, SetCustomColors or
''' LoadCustomFromSettings choose the active colour set. Apply and the Refresh methods then push
''' whatever set is active at that moment onto forms and menus, so they must run after a theme is
''' chosen for it to show.
''' </summary>
Public Module ThemeManager

    ''' <summary>
    ''' One KryptonManager shared by ApplyGlobalPalette and DeriveColorsFromPalette, created by
    ''' whichever of them runs first.
    ''' </summary>
    Private _manager As KryptonManager = Nothing
    Private _currentName As String = "Office2010Blue"
    ''' <summary>
    ''' Only the built-in branch of SetTheme changes this. While "Custom" is active it still holds
    ''' the last built-in mode, and ApplyGlobalPalette keeps putting that palette on Krypton
    ''' controls.
    ''' </summary>
    Private _currentMode As PaletteMode = PaletteMode.Office2010Blue
    ''' <summary>
    ''' The active colour set. It stays Nothing until GetColors, SetTheme, SetCustomColors or
    ''' LoadCustomFromSettings fills it, and the icon refresh methods and GetStrengthBarBack read it
    ''' directly without that lazy step.
    ''' </summary>
    Private _colors As ThemeColors = Nothing
    ''' <summary>
    ''' The user-defined set, kept apart from _colors so that switching back to "Custom" after a
    ''' built-in theme restores the same colours.
    ''' </summary>
    Private _custom As ThemeColors = Nothing
    ''' <summary>
    ''' Recomputed from FormBack by IsLight each time a theme setter runs. GetColors does not set
    ''' it, so it reads False until one of the setters has run.
    ''' </summary>
    Private _isDark As Boolean = False

    ''' <summary>
    ''' Built lazily by BuildThemes the first time AvailableThemes is read.
    ''' </summary>
    Private _themes As List(Of ThemeEntry) = Nothing

    ''' <summary>
    ''' Returns the same list instance on every call, so a caller that changes the list also changes
    ''' what SetTheme, DisplayName and GetBaseColors can find.
    ''' </summary>
    Public ReadOnly Property AvailableThemes As List(Of ThemeEntry)
        Get
            If _themes Is Nothing Then BuildThemes()
            Return _themes
        End Get
    End Property

    ''' <summary>
    ''' Holds either a Name from AvailableThemes or "Custom", the two kinds of value SetTheme and
    ''' DisplayName accept.
    ''' </summary>
    Public ReadOnly Property CurrentThemeName As String
        Get
            Return _currentName
        End Get
    End Property

    Public ReadOnly Property CurrentPaletteMode As PaletteMode
        Get
            Return _currentMode
        End Get
    End Property

    Public ReadOnly Property IsDark As Boolean
        Get
            Return _isDark
        End Get
    End Property

    ''' <summary>
    ''' Caches the set derived for _currentMode on the first call. Later calls return the cached set
    ''' until a theme setter replaces it, so GetColors alone never reflects a mode change.
    ''' </summary>
    Public Function GetColors() As ThemeColors
        If _colors Is Nothing Then
            ' First access (startup) — read colors from the current palette mode
            _colors = DeriveColorsFromPalette(_currentMode)
        End If
        Return _colors
    End Function

    ''' <summary>
    ''' Creates the shared manager if needed and makes the current built-in mode the global Krypton
    ''' palette. SetTheme calls it last, after _currentMode has been updated.
    ''' </summary>
    Public Sub ApplyGlobalPalette()
        If _manager Is Nothing Then
            _manager = New KryptonManager()
        End If
        _manager.GlobalPaletteMode = _currentMode
    End Sub

    Public Sub SetTheme(name As String)
        ' The custom path keeps _currentMode and skips ApplyGlobalPalette. Krypton controls
        ' therefore stay on the last built-in palette while the module's own colours switch to the
        ' user set.
        If name = "Custom" Then
            ' With no user set yet, the colours derived for Office2010Blue become the custom set,
            ' so editing starts from that theme's values.
            If _custom Is Nothing Then _custom = GetBaseColors("Office2010Blue")
            _currentName = "Custom"
            _colors = _custom
            ' Derive _isDark from the custom palette background
            _isDark = Not IsLight(_colors.FormBack)
            Return
        End If

        ' A name with no match falls back to Office2010Blue. BuildThemes always adds that entry,
        ' so t is never Nothing after the second lookup.
        Dim t = AvailableThemes.FirstOrDefault(Function(x) x.Name = name)
        If t Is Nothing Then
            name = "Office2010Blue"
            t = AvailableThemes.FirstOrDefault(Function(x) x.Name = name)
        End If

        ' Stores the entry's own Name rather than the argument, so CurrentThemeName always matches
        ' a list entry even after a fallback.
        _currentName = t.Name
        _currentMode = t.Mode

        ' Derive colors from the selected palette
        _colors = DeriveColorsFromPalette(_currentMode)

        ' Derive _isDark from the palette background itself
        _isDark = Not IsLight(_colors.FormBack)

        ' DeriveColorsFromPalette only switches the global palette temporarily and then puts back
        ' the old one. This call is what leaves the new mode in place for Krypton controls.
        ApplyGlobalPalette()
    End Sub

    ''' <summary>
    ''' Makes the given set both the stored custom set and the active one. Like the custom branch of
    ''' SetTheme, it leaves _currentMode and the Krypton palette unchanged. For example, a FormBack
    ''' of (37,37,38) has luminance about 37.1, below 128, so IsDark becomes True.
    ''' </summary>
    Public Sub SetCustomColors(colors As ThemeColors)
        _custom = colors
        _currentName = "Custom"
        _colors = colors
        _isDark = Not IsLight(colors.FormBack)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole custom set from the eight stored base colours plus the optional icon
    ''' colour, deriving every other member from them. When the theme name is not "Custom" or
    ''' CustomFormBack is 0, nothing changes and the previous state stays.
    ''' </summary>
    Public Sub LoadCustomFromSettings(settings As AppSettings)
        ' 0 (transparent, which no chosen colour is) is treated as "no stored custom colours", so
        ' the block runs only when a custom form background was saved; opaque white is -1.
        If settings.ThemeName = "Custom" AndAlso settings.CustomFormBack <> 0 Then
            _currentName = "Custom"
            ' Derived members follow fixed rules. Text on the accent is black or white by IsLight:
            ' accent (0,120,212) gives 0×0.299 + 120×0.587 + 212×0.114 ≈ 94.6, so AccentFore,
            ' GridSelectionFore and StatusFore all come out White. Borders, highlights and
            ' separators are ControlPaint shades of the base colours. Text boxes are white on a
            ' light control background and a slightly lightened control background otherwise. Both
            ' menu icon colours use the stored icon colour when it is not 0. Otherwise they use
            ' the accent on a light menu and a lightened accent on a dark one.
            _custom = New ThemeColors With {
                .FormBack = Color.FromArgb(settings.CustomFormBack),
                .ControlBack = Color.FromArgb(settings.CustomControlBack),
                .ControlFore = Color.FromArgb(settings.CustomControlFore),
                .Accent = Color.FromArgb(settings.CustomAccent),
                .GridBack = Color.FromArgb(settings.CustomGridBack),
                .GridFore = Color.FromArgb(settings.CustomGridFore),
                .MenuBack = Color.FromArgb(settings.CustomMenuBack),
                .MenuFore = Color.FromArgb(settings.CustomMenuFore),
                .AccentFore = If(IsLight(Color.FromArgb(settings.CustomAccent)), Color.Black, Color.White),
                .GridHeaderBack = Color.FromArgb(settings.CustomControlBack),
                .GridHeaderFore = Color.FromArgb(settings.CustomControlFore),
                .GridSelectionBack = Color.FromArgb(settings.CustomAccent),
                .GridSelectionFore = If(IsLight(Color.FromArgb(settings.CustomAccent)), Color.Black, Color.White),
                .GridBorderColor = ControlPaint.Dark(Color.FromArgb(settings.CustomControlBack), 0.1F),
                .GridAltRow = Color.FromArgb(settings.CustomControlBack),
                .MenuHighlight = ControlPaint.Dark(Color.FromArgb(settings.CustomMenuBack), 0.1F),
                .MenuBorder = ControlPaint.Dark(Color.FromArgb(settings.CustomMenuBack), 0.3F),
                .StatusBack = Color.FromArgb(settings.CustomAccent),
                .StatusFore = If(IsLight(Color.FromArgb(settings.CustomAccent)), Color.Black, Color.White),
                .TextBoxBack = If(IsLight(Color.FromArgb(settings.CustomControlBack)), Color.White, ControlPaint.Light(Color.FromArgb(settings.CustomControlBack), 0.05F)),
                .TextBoxFore = Color.FromArgb(settings.CustomControlFore),
                .TextBoxBorder = ControlPaint.Dark(Color.FromArgb(settings.CustomControlBack), 0.2F),
                .LabelFore = Color.FromArgb(settings.CustomControlFore),
                .SecondaryFore = ControlPaint.Dark(Color.FromArgb(settings.CustomControlFore), 0.3F),
                .ButtonBack = Color.FromArgb(settings.CustomControlBack),
                .ButtonFore = Color.FromArgb(settings.CustomControlFore),
                .PopupBack = Color.FromArgb(settings.CustomFormBack),
                .PopupBorder = ControlPaint.Dark(Color.FromArgb(settings.CustomFormBack), 0.2F),
                .PopupSelected = ControlPaint.Dark(Color.FromArgb(settings.CustomAccent), 0.1F),
                .SeparatorColor = ControlPaint.Light(Color.FromArgb(settings.CustomMenuBack), 0.3F),
                .PanelBack = Color.FromArgb(settings.CustomFormBack),
                .GroupBoxFore = Color.FromArgb(settings.CustomAccent),
                .StrengthBarBack = ControlPaint.Dark(Color.FromArgb(settings.CustomFormBack), 0.05F),
                .MenuIconAccent = If(settings.CustomMenuIconColor <> 0, Color.FromArgb(settings.CustomMenuIconColor), If(IsLight(Color.FromArgb(settings.CustomMenuBack)), Color.FromArgb(settings.CustomAccent), ControlPaint.Light(Color.FromArgb(settings.CustomAccent), 0.6F))),
                .MenuIconNeutral = If(settings.CustomMenuIconColor <> 0, Color.FromArgb(settings.CustomMenuIconColor), If(IsLight(Color.FromArgb(settings.CustomMenuBack)), Color.FromArgb(settings.CustomAccent), ControlPaint.Light(Color.FromArgb(settings.CustomAccent), 0.6F)))
            }
            ' The loaded set becomes active at once, while _currentMode keeps whatever built-in
            ' mode was set before.
            _colors = _custom
            _isDark = Not IsLight(_colors.FormBack)
        End If
    End Sub

    ''' <summary>
    ''' Writes from _colors rather than _custom, so whichever set is active, built-in or custom, is
    ''' what gets stored. Only the eight base colours and MenuIconAccent are kept;
    ''' LoadCustomFromSettings derives the rest again on load. _colors must already be set.
    ''' </summary>
    Public Sub SaveCustomToSettings(settings As AppSettings)
        settings.CustomFormBack = _colors.FormBack.ToArgb()
        settings.CustomControlBack = _colors.ControlBack.ToArgb()
        settings.CustomControlFore = _colors.ControlFore.ToArgb()
        settings.CustomAccent = _colors.Accent.ToArgb()
        settings.CustomGridBack = _colors.GridBack.ToArgb()
        settings.CustomGridFore = _colors.GridFore.ToArgb()
        settings.CustomMenuBack = _colors.MenuBack.ToArgb()
        settings.CustomMenuFore = _colors.MenuFore.ToArgb()
        ' MenuIconAccent is always written. After a round trip through LoadCustomFromSettings,
        ' this stored value is used for both icon colours instead of the accent-based choice, as
        ' long as it differs from 0.
        settings.CustomMenuIconColor = _colors.MenuIconAccent.ToArgb()
    End Sub

    ''' <summary>
    ''' Weighted sum of the red, green and blue channels, with alpha ignored. White gives 255, so it
    ''' is light. (37,37,38) gives about 37.1, so it is dark. A sum of exactly 128 counts as dark
    ''' because the test is strict.
    ''' </summary>
    Public Function IsLight(c As Color) As Boolean
        Return c.R * 0.299 + c.G * 0.587 + c.B * 0.114 > 128
    End Function

    ''' <summary>
    ''' Looks in the built-in list first. "Custom" then maps to its fixed text, and any other
    ''' unknown name is returned unchanged, so callers always get something to show.
    ''' </summary>
    Public Function DisplayName(name As String) As String
        Dim t = AvailableThemes.FirstOrDefault(Function(x) x.Name = name)
        If t IsNot Nothing Then Return t.DisplayName
        If name = "Custom" Then Return "Προσαρμοσμένο"
        Return name
    End Function

    ''' <summary>
    ''' Derives a fresh set on every call without changing the active state, because the derivation
    ''' restores the global palette. Unknown names yield Office2010Blue colours, the same fallback
    ''' SetTheme uses.
    ''' </summary>
    Public Function GetBaseColors(name As String) As ThemeColors
        Dim t = AvailableThemes.FirstOrDefault(Function(x) x.Name = name)
        If t Is Nothing Then Return DeriveColorsFromPalette(PaletteMode.Office2010Blue)
        Return DeriveColorsFromPalette(t.Mode)
    End Function

    ''' <summary>
    ''' Each Name is the exact text that SetTheme, DisplayName and GetBaseColors match against, and
    ''' the list order is the order AvailableThemes returns. Office2010Blue must stay in the list
    ''' because the fallbacks in SetTheme depend on finding it.
    ''' </summary>
    Private Sub BuildThemes()
        _themes = New List(Of ThemeEntry)
        _themes.Add(New ThemeEntry With {.Name = "Office2010Blue", .DisplayName = "Office 2010 (Μπλε)", .Mode = PaletteMode.Office2010Blue})
        _themes.Add(New ThemeEntry With {.Name = "Office2010Silver", .DisplayName = "Office 2010 (Ασημί)", .Mode = PaletteMode.Office2010Silver})
        _themes.Add(New ThemeEntry With {.Name = "Office2010Black", .DisplayName = "Office 2010 (Μαύρο)", .Mode = PaletteMode.Office2010Black})
        _themes.Add(New ThemeEntry With {.Name = "Office2013White", .DisplayName = "Office 2013 (Λευκό)", .Mode = PaletteMode.Office2013White})
        _themes.Add(New ThemeEntry With {.Name = "Microsoft365Blue", .DisplayName = "Microsoft 365 (Μπλε)", .Mode = PaletteMode.Microsoft365Blue})
        _themes.Add(New ThemeEntry With {.Name = "Microsoft365Silver", .DisplayName = "Microsoft 365 (Ασημί)", .Mode = PaletteMode.Microsoft365Silver})
        _themes.Add(New ThemeEntry With {.Name = "Microsoft365Black", .DisplayName = "Microsoft 365 (Μαύρο)", .Mode = PaletteMode.Microsoft365Black})
        _themes.Add(New ThemeEntry With {.Name = "VisualStudio2010Render2010", .DisplayName = "Visual Studio 2010", .Mode = PaletteMode.VisualStudio2010Render2010})
        _themes.Add(New ThemeEntry With {.Name = "ProfessionalSystem", .DisplayName = "Σύστημα (Professional)", .Mode = PaletteMode.ProfessionalSystem})
    End Sub

    ' ============================================================
    '  Derive ThemeColors from a Krypton palette mode
    ' ============================================================

    Private Function DeriveColorsFromPalette(mode As PaletteMode) As ThemeColors
        ' Reads colours by briefly switching the global Krypton palette to mode, querying
        ' CurrentGlobalPalette, and then restoring the saved mode. Each slot takes the palette
        ' colour if Valid accepts it, otherwise the matching slot of a fixed light or dark set.
        ' Some slots copy others, and a per-mode block at the end overrides a few.
        If _manager Is Nothing Then _manager = New KryptonManager()
        Dim savedMode = _manager.GlobalPaletteMode

        _manager.GlobalPaletteMode = mode
        ' CurrentGlobalPalette is read after the assignment so it reflects mode. All queries use
        ' the Normal state except the accent probe.
        Dim pal As PaletteBase = KryptonManager.CurrentGlobalPalette
        Dim ps = PaletteState.Normal

        Dim c As New ThemeColors

        Dim mainBack = pal.GetBackColor1(PaletteBackStyle.FormMain, ps)
        Dim ctrlBack = pal.GetBackColor1(PaletteBackStyle.ControlClient, ps)
        Dim ctrlFore = pal.GetContentShortTextColor1(PaletteContentStyle.LabelNormalPanel, ps)
        ' The accent is first taken from the pressed PanelClient background. If that is
        ' transparent or equal to the control background, ButtonCommand's normal background is
        ' tried. If that is transparent too, the fixed colour (0,120,212) is used.
        Dim accentBack = pal.GetBackColor1(PaletteBackStyle.PanelClient, PaletteState.Pressed)
        If accentBack.A = 0 OrElse accentBack = ctrlBack Then
            accentBack = pal.GetBackColor1(PaletteBackStyle.ButtonCommand, ps)
        End If
        If accentBack.A = 0 Then
            accentBack = Color.FromArgb(0, 120, 212)
        End If

        ' Darkness is judged from the form background, or from the control background when the
        ' form background is transparent. For example, (51,51,55) gives about 51.5, so the theme
        ' counts as dark. This one flag picks the fallback set, the SecondaryFore grey and the
        ' direction of every Tint below.
        Dim isDark = Not IsLight(If(mainBack.A = 0, ctrlBack, mainBack))

        Dim fallback = If(isDark, GetDarkGreyColors(), GetWhiteColors())

        ' Valid rejects transparent and pure black values. A palette that reports (0,0,0) for a
        ' slot therefore gets the fallback instead; for ControlFore in the light set that is
        ' SystemColors.ControlText.
        c.FormBack = Valid(mainBack, fallback.FormBack)
        c.ControlBack = Valid(ctrlBack, fallback.ControlBack)
        c.ControlFore = Valid(ctrlFore, fallback.ControlFore)
        c.Accent = Valid(accentBack, fallback.Accent)
        ' Computed from the accepted Accent, so the text colour always matches the accent actually
        ' used.
        c.AccentFore = If(IsLight(c.Accent), Color.Black, Color.White)

        c.GridBack = Valid(pal.GetBackColor1(PaletteBackStyle.GridBackgroundSheet, ps), fallback.GridBack)
        c.GridFore = Valid(pal.GetContentShortTextColor1(PaletteContentStyle.GridDataCellSheet, ps), fallback.GridFore)
        c.GridHeaderBack = Valid(pal.GetBackColor1(PaletteBackStyle.GridHeaderColumnSheet, ps), fallback.GridHeaderBack)
        c.GridHeaderFore = Valid(pal.GetContentShortTextColor1(PaletteContentStyle.GridHeaderColumnSheet, ps), fallback.GridHeaderFore)

        ' Grid selection reuses the accent pair, so selected cells always match the accent.
        c.GridSelectionBack = c.Accent
        c.GridSelectionFore = c.AccentFore
        c.GridBorderColor = Valid(pal.GetBorderColor1(PaletteBorderStyle.GridDataCellSheet, ps), ControlPaint.Dark(c.ControlBack, 0.1F))
        ' Alternate rows are a 4% tint of the grid background, darker on light themes and lighter
        ' on dark ones. The per-mode block below may replace this value.
        c.GridAltRow = Tint(c.GridBack, isDark, 0.04F)

        c.MenuBack = Valid(pal.GetBackColor1(PaletteBackStyle.ButtonStandalone, ps), fallback.MenuBack)
        c.MenuFore = Valid(pal.GetContentShortTextColor1(PaletteContentStyle.ContextMenuItemTextStandard, ps), fallback.MenuFore)
        ' When the palette gives nothing usable, the highlight is a strong 40% tint of the menu
        ' background, lighter on dark themes.
        c.MenuHighlight = Valid(pal.GetBackColor1(PaletteBackStyle.ContextMenuItemHighlight, ps), Tint(c.MenuBack, isDark, 0.4F))
        c.MenuBorder = Valid(pal.GetBorderColor1(PaletteBorderStyle.ButtonStandalone, ps), ControlPaint.Dark(c.MenuBack, 0.3F))

        ' The status bar follows the form background and control text here. The custom set built
        ' by LoadCustomFromSettings uses the accent instead.
        c.StatusBack = c.FormBack
        c.StatusFore = c.ControlFore

        c.TextBoxBack = Valid(pal.GetBackColor1(PaletteBackStyle.InputControlStandalone, ps), fallback.TextBoxBack)
        c.TextBoxFore = Valid(pal.GetContentShortTextColor1(PaletteContentStyle.InputControlStandalone, ps), fallback.TextBoxFore)
        c.TextBoxBorder = Valid(pal.GetBorderColor1(PaletteBorderStyle.InputControlStandalone, ps), ControlPaint.Dark(c.ControlBack, 0.2F))

        c.LabelFore = c.ControlFore
        ' Fixed greys chosen by darkness rather than read from the palette.
        c.SecondaryFore = If(isDark, Color.FromArgb(170, 170, 170), Color.FromArgb(110, 110, 110))
        c.ButtonBack = Valid(pal.GetBackColor1(PaletteBackStyle.PanelClient, ps), fallback.ButtonBack)
        c.ButtonFore = Valid(pal.GetContentShortTextColor1(PaletteContentStyle.ButtonStandalone, ps), fallback.ButtonFore)

        ' Popups copy the menu colours, so popups and menus always match for built-in themes.
        c.PopupBack = c.MenuBack
        c.PopupBorder = c.MenuBorder
        c.PopupSelected = c.MenuHighlight
        c.SeparatorColor = Valid(pal.GetBorderColor1(PaletteBorderStyle.SeparatorHighProfile, ps), ControlPaint.Dark(c.ControlBack, 0.2F))

        c.PanelBack = c.ControlBack
        c.GroupBoxFore = c.ControlFore
        c.StrengthBarBack = Tint(c.ControlBack, isDark, 0.05F)

        ' Default icon colours before the per-mode overrides: the accent for accent icons and the
        ' secondary grey for neutral ones.
        c.MenuIconAccent = c.Accent
        c.MenuIconNeutral = c.SecondaryFore

        ' Listed modes replace MenuIconAccent and either GridBorderColor or GridAltRow with fixed
        ' or lightened values. Modes not listed, such as Office2010Black and Microsoft365Black,
        ' keep the derived values.
        Select Case mode
            Case PaletteMode.Office2010Blue
                c.MenuIconAccent = Color.FromArgb(230, 53, 98)
                c.GridBorderColor = Lighten(c.ControlBack, 0.1F)
            Case PaletteMode.Office2010Silver
                c.MenuIconAccent = Color.FromArgb(230, 53, 98)
                c.GridBorderColor = Lighten(c.ControlBack, 0.07F)
            Case PaletteMode.Office2013White
                c.MenuIconAccent = Color.FromArgb(69, 138, 214)
                c.GridBorderColor = Lighten(c.ControlBack, 0.07F)
            Case PaletteMode.Microsoft365Blue, PaletteMode.Microsoft365Silver
                c.MenuIconAccent = Color.FromArgb(230, 53, 98)
                c.GridBorderColor = Lighten(c.ControlBack, 0.1F)
            Case PaletteMode.VisualStudio2010Render2010
                c.MenuIconAccent = Color.FromArgb(69, 138, 214)
                c.GridAltRow = Lighten(c.GridBack, 0.08F)
            Case PaletteMode.ProfessionalSystem
                c.MenuIconAccent = Color.FromArgb(40, 140, 220)
                c.GridAltRow = Color.FromArgb(220, 230, 240)
        End Select

        ' Puts back the mode saved on entry, so callers such as GetBaseColors leave the
        ' application's palette as it was.
        _manager.GlobalPaletteMode = savedMode
        Return c
    End Function

    ''' <summary>
    ''' A fully transparent colour and pure black both count as missing, so this helper never passes
    ''' true black through from a palette. The fallback is returned without being checked itself.
    ''' </summary>
    Private Function Valid(c As Color, fallback As Color) As Color
        If c.A = 0 Then Return fallback
        If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then Return fallback
        Return c
    End Function

    ''' <summary>
    ''' Shades a colour away from the theme's overall brightness: it lightens on dark themes and
    ''' darkens on light ones, by the given ControlPaint amount.
    ''' </summary>
    Private Function Tint(base As Color, isDark As Boolean, amount As Single) As Color
        If isDark Then Return ControlPaint.Light(base, amount)
        Return ControlPaint.Dark(base, amount)
    End Function

    ''' <summary>
    ''' Always lightens, whatever the theme's darkness, unlike Tint.
    ''' </summary>
    Private Function Lighten(c As Color, amount As Single) As Color
        Return ControlPaint.Light(c, amount)
    End Function

    ' ============================================================
    '  Pre-defined custom palettes (for non-valid palette fallback)
    ' ============================================================

    Private Function GetWhiteColors() As ThemeColors
        ' The light fallback, picked by DeriveColorsFromPalette when the background is light. Only
        ' the fourteen slots that method passes to Valid take effect; the rest are overwritten by
        ' its own copies and tints. The SystemColors entries follow the current Windows colour
        ' settings.
        Return New ThemeColors With {
            .FormBack = SystemColors.Control,
            .ControlBack = SystemColors.Control,
            .ControlFore = SystemColors.ControlText,
            .Accent = Color.FromArgb(0, 120, 212),
            .AccentFore = Color.White,
            .GridBack = Color.White,
            .GridFore = Color.FromArgb(30, 30, 30),
            .GridHeaderBack = SystemColors.Control,
            .GridHeaderFore = SystemColors.ControlText,
            .GridSelectionBack = Color.FromArgb(0, 120, 212),
            .GridSelectionFore = Color.White,
            .GridBorderColor = Color.FromArgb(200, 200, 200),
            .GridAltRow = Color.FromArgb(248, 248, 248),
            .MenuBack = SystemColors.Control,
            .MenuFore = SystemColors.ControlText,
            .MenuHighlight = Color.FromArgb(230, 240, 250),
            .MenuBorder = Color.FromArgb(200, 200, 200),
            .StatusBack = Color.FromArgb(0, 120, 212),
            .StatusFore = Color.White,
            .TextBoxBack = Color.White,
            .TextBoxFore = Color.FromArgb(30, 30, 30),
            .TextBoxBorder = Color.FromArgb(200, 200, 200),
            .LabelFore = SystemColors.ControlText,
            .SecondaryFore = Color.FromArgb(120, 120, 120),
            .ButtonBack = SystemColors.Control,
            .ButtonFore = SystemColors.ControlText,
            .PopupBack = Color.FromArgb(245, 245, 245),
            .PopupBorder = Color.FromArgb(200, 200, 200),
            .PopupSelected = Color.FromArgb(230, 240, 250),
            .SeparatorColor = Color.FromArgb(200, 200, 200),
            .PanelBack = SystemColors.Control,
            .GroupBoxFore = SystemColors.ControlText,
            .StrengthBarBack = Color.FromArgb(230, 230, 230),
            .MenuIconAccent = Color.FromArgb(0, 120, 212),
            .MenuIconNeutral = Color.FromArgb(0, 120, 212)
        }
    End Function

    Private Function GetDarkGreyColors() As ThemeColors
        ' The dark fallback, playing the same role for dark backgrounds, and likewise only
        ' consulted for the slots DeriveColorsFromPalette reads through Valid.
        Return New ThemeColors With {
            .FormBack = Color.FromArgb(37, 37, 38),
            .ControlBack = Color.FromArgb(51, 51, 55),
            .ControlFore = Color.FromArgb(241, 241, 241),
            .Accent = Color.FromArgb(86, 156, 214),
            .AccentFore = Color.White,
            .GridBack = Color.FromArgb(30, 30, 30),
            .GridFore = Color.FromArgb(220, 220, 220),
            .GridHeaderBack = Color.FromArgb(51, 51, 55),
            .GridHeaderFore = Color.FromArgb(200, 200, 200),
            .GridSelectionBack = Color.FromArgb(86, 156, 214),
            .GridSelectionFore = Color.White,
            .GridBorderColor = Color.FromArgb(60, 60, 60),
            .GridAltRow = Color.FromArgb(35, 35, 35),
            .MenuBack = Color.FromArgb(37, 37, 38),
            .MenuFore = Color.FromArgb(220, 220, 220),
            .MenuHighlight = Color.FromArgb(62, 62, 66),
            .MenuBorder = Color.FromArgb(80, 80, 80),
            .StatusBack = Color.FromArgb(0, 122, 204),
            .StatusFore = Color.White,
            .TextBoxBack = Color.FromArgb(60, 60, 64),
            .TextBoxFore = Color.FromArgb(241, 241, 241),
            .TextBoxBorder = Color.FromArgb(80, 80, 80),
            .LabelFore = Color.FromArgb(220, 220, 220),
            .SecondaryFore = Color.FromArgb(160, 160, 160),
            .ButtonBack = Color.FromArgb(62, 62, 66),
            .ButtonFore = Color.FromArgb(241, 241, 241),
            .PopupBack = Color.FromArgb(37, 37, 38),
            .PopupBorder = Color.FromArgb(80, 80, 80),
            .PopupSelected = Color.FromArgb(62, 78, 100),
            .SeparatorColor = Color.FromArgb(80, 80, 80),
            .PanelBack = Color.FromArgb(37, 37, 38),
            .GroupBoxFore = Color.FromArgb(200, 200, 200),
            .StrengthBarBack = Color.FromArgb(60, 60, 60),
            .MenuIconAccent = Color.FromArgb(200, 200, 200),
            .MenuIconNeutral = Color.FromArgb(200, 200, 200)
        }
    End Function

    ' Unused custom palettes kept as reference
    Private Function GetColorfulColors() As ThemeColors
        Return New ThemeColors With {
            .FormBack = Color.FromArgb(240, 235, 255),
            .ControlBack = Color.FromArgb(245, 242, 255),
            .ControlFore = Color.FromArgb(40, 30, 70),
            .Accent = Color.FromArgb(108, 55, 180),
            .AccentFore = Color.White,
            .GridBack = Color.White,
            .GridFore = Color.FromArgb(40, 30, 70),
            .GridHeaderBack = Color.FromArgb(108, 55, 180),
            .GridHeaderFore = Color.White,
            .GridSelectionBack = Color.FromArgb(108, 55, 180),
            .GridSelectionFore = Color.White,
            .GridBorderColor = Color.FromArgb(190, 175, 220),
            .GridAltRow = Color.FromArgb(245, 242, 255),
            .MenuBack = Color.FromArgb(108, 55, 180),
            .MenuFore = Color.White,
            .MenuHighlight = Color.FromArgb(130, 80, 200),
            .MenuBorder = Color.FromArgb(90, 45, 155),
            .StatusBack = Color.FromArgb(108, 55, 180),
            .StatusFore = Color.White,
            .TextBoxBack = Color.White,
            .TextBoxFore = Color.FromArgb(40, 30, 70),
            .TextBoxBorder = Color.FromArgb(190, 175, 220),
            .LabelFore = Color.FromArgb(40, 30, 70),
            .SecondaryFore = Color.FromArgb(120, 100, 160),
            .ButtonBack = Color.FromArgb(108, 55, 180),
            .ButtonFore = Color.White,
            .PopupBack = Color.FromArgb(245, 242, 255),
            .PopupBorder = Color.FromArgb(190, 175, 220),
            .PopupSelected = Color.FromArgb(220, 210, 245),
            .SeparatorColor = Color.FromArgb(190, 175, 220),
            .PanelBack = Color.FromArgb(240, 235, 255),
            .GroupBoxFore = Color.FromArgb(108, 55, 180),
            .StrengthBarBack = Color.FromArgb(220, 210, 245),
            .MenuIconAccent = Color.FromArgb(220, 207, 241),
            .MenuIconNeutral = Color.FromArgb(220, 207, 241)
        }
    End Function

    Private Function GetColorfulGreenColors() As ThemeColors
        Return New ThemeColors With {
            .FormBack = Color.FromArgb(235, 250, 240),
            .ControlBack = Color.FromArgb(240, 250, 245),
            .ControlFore = Color.FromArgb(25, 70, 45),
            .Accent = Color.FromArgb(30, 135, 80),
            .AccentFore = Color.White,
            .GridBack = Color.White,
            .GridFore = Color.FromArgb(25, 70, 45),
            .GridHeaderBack = Color.FromArgb(30, 135, 80),
            .GridHeaderFore = Color.White,
            .GridSelectionBack = Color.FromArgb(30, 135, 80),
            .GridSelectionFore = Color.White,
            .GridBorderColor = Color.FromArgb(170, 215, 190),
            .GridAltRow = Color.FromArgb(240, 250, 245),
            .MenuBack = Color.FromArgb(30, 135, 80),
            .MenuFore = Color.White,
            .MenuHighlight = Color.FromArgb(45, 155, 95),
            .MenuBorder = Color.FromArgb(20, 110, 65),
            .StatusBack = Color.FromArgb(30, 135, 80),
            .StatusFore = Color.White,
            .TextBoxBack = Color.White,
            .TextBoxFore = Color.FromArgb(25, 70, 45),
            .TextBoxBorder = Color.FromArgb(170, 215, 190),
            .LabelFore = Color.FromArgb(25, 70, 45),
            .SecondaryFore = Color.FromArgb(100, 150, 120),
            .ButtonBack = Color.FromArgb(30, 135, 80),
            .ButtonFore = Color.White,
            .PopupBack = Color.FromArgb(240, 250, 245),
            .PopupBorder = Color.FromArgb(170, 215, 190),
            .PopupSelected = Color.FromArgb(210, 240, 225),
            .SeparatorColor = Color.FromArgb(170, 215, 190),
            .PanelBack = Color.FromArgb(235, 250, 240),
            .GroupBoxFore = Color.FromArgb(30, 135, 80),
            .StrengthBarBack = Color.FromArgb(210, 240, 225),
            .MenuIconAccent = Color.FromArgb(207, 241, 220),
            .MenuIconNeutral = Color.FromArgb(207, 241, 220)
        }
    End Function

    Private Function GetColorfulBlueColors() As ThemeColors
        Return New ThemeColors With {
            .FormBack = Color.FromArgb(232, 240, 250),
            .ControlBack = Color.FromArgb(238, 244, 252),
            .ControlFore = Color.FromArgb(25, 55, 90),
            .Accent = Color.FromArgb(30, 110, 200),
            .AccentFore = Color.White,
            .GridBack = Color.White,
            .GridFore = Color.FromArgb(25, 55, 90),
            .GridHeaderBack = Color.FromArgb(30, 110, 200),
            .GridHeaderFore = Color.White,
            .GridSelectionBack = Color.FromArgb(30, 110, 200),
            .GridSelectionFore = Color.White,
            .GridBorderColor = Color.FromArgb(170, 200, 225),
            .GridAltRow = Color.FromArgb(238, 244, 252),
            .MenuBack = Color.FromArgb(30, 110, 200),
            .MenuFore = Color.White,
            .MenuHighlight = Color.FromArgb(50, 130, 220),
            .MenuBorder = Color.FromArgb(20, 90, 170),
            .StatusBack = Color.FromArgb(30, 110, 200),
            .StatusFore = Color.White,
            .TextBoxBack = Color.White,
            .TextBoxFore = Color.FromArgb(25, 55, 90),
            .TextBoxBorder = Color.FromArgb(170, 200, 225),
            .LabelFore = Color.FromArgb(25, 55, 90),
            .SecondaryFore = Color.FromArgb(100, 130, 165),
            .ButtonBack = Color.FromArgb(30, 110, 200),
            .ButtonFore = Color.White,
            .PopupBack = Color.FromArgb(238, 244, 252),
            .PopupBorder = Color.FromArgb(170, 200, 225),
            .PopupSelected = Color.FromArgb(210, 228, 245),
            .SeparatorColor = Color.FromArgb(170, 200, 225),
            .PanelBack = Color.FromArgb(232, 240, 250),
            .GroupBoxFore = Color.FromArgb(30, 110, 200),
            .StrengthBarBack = Color.FromArgb(210, 228, 245),
            .MenuIconAccent = Color.FromArgb(205, 225, 245),
            .MenuIconNeutral = Color.FromArgb(205, 225, 245)
        }
    End Function

    ' ============================================================
    '  Windows Dark / Light Mode Detection
    ' ============================================================

    Private Function IsWindowsDarkMode() As Boolean
        Try
            Dim key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(
                "Software\Microsoft\Windows\CurrentVersion\Themes\Personalize")
            If key IsNot Nothing Then
                Dim val = key.GetValue("AppsUseLightTheme")
                If val IsNot Nothing Then
                    Return CInt(val) = 0
                End If
            End If
        Catch
        End Try
        Return False
    End Function

    ' ============================================================
    '  Apply theme to form + all children
    ' ============================================================

    Public Sub Apply(frm As Form)
        ' Entry point for a form. It takes colours through GetColors, so an Apply before any theme
        ' setter styles the form with the default Office2010Blue-derived set.
        Dim c = GetColors()
        ApplyToForm(frm, c)
    End Sub

    ''' <summary>
    ''' Strips are styled only when they are direct children of the form. ApplyControls skips strips
    ''' at every depth, so a strip nested in a panel keeps its own colours.
    ''' </summary>
    Private Sub ApplyToForm(frm As Form, c As ThemeColors)
        frm.BackColor = c.FormBack

        ' MenuStrip and StatusStrip are tested before ToolStrip because both derive from ToolStrip
        ' and would otherwise get the tool strip style.
        For Each ctrl As Object In frm.Controls
            If TypeOf ctrl Is MenuStrip Then
                StyleMenu(CType(ctrl, MenuStrip), c)
            ElseIf TypeOf ctrl Is StatusStrip Then
                StyleStatus(CType(ctrl, StatusStrip), c)
            ElseIf TypeOf ctrl Is ToolStrip Then
                StyleToolStrip(CType(ctrl, ToolStrip), c)
            End If
        Next
        ' The form background is set first; then every descendant is walked.
        ApplyControls(frm, c)
    End Sub

    ''' <summary>
    ''' Walks every control depth-first. The ElseIf chain takes the first matching type, so its
    ''' order decides the outcome; for example, any control deriving from Panel gets the Panel
    ''' branch. HasChildren and Name are reached through late binding on Object.
    ''' </summary>
    Private Sub ApplyControls(parent As Control, c As ThemeColors)
        For Each ctrl As Object In parent.Controls
            If TypeOf ctrl Is MenuStrip Then Continue For
            If TypeOf ctrl Is StatusStrip Then Continue For
            If TypeOf ctrl Is ToolStrip Then Continue For
            ' Continue For also skips the recursion at the bottom, so the children of skipped
            ' strips and ribbons are never styled here.
            If TypeOf ctrl Is RibbonControl Then Continue For

            ' Grids get the full cell and header styling from StyleGrid, and the recursion below
            ' still visits their child controls.
            If TypeOf ctrl Is DataGridView Then
                StyleGrid(CType(ctrl, DataGridView), c)
            ElseIf TypeOf ctrl Is TextBox Then
                Dim tb = CType(ctrl, TextBox)
                If tb.Multiline Then
                    tb.BackColor = c.TextBoxBack
                    tb.ForeColor = c.TextBoxFore
                    tb.BorderStyle = BorderStyle.FixedSingle
                Else
                    tb.BackColor = c.TextBoxBack
                    tb.ForeColor = c.TextBoxFore
                    tb.BorderStyle = BorderStyle.FixedSingle
                End If
            ElseIf TypeOf ctrl Is Button Then
                Dim b = CType(ctrl, Button)
                ' Buttons whose background is exactly one of two fixed colours keep that
                ' background and only get the accent foreground. All other buttons become flat
                ' buttons in theme colours, with the hover colour taken from MenuHighlight.
                If b.BackColor = Color.FromArgb(0, 120, 212) OrElse
                   b.BackColor = Color.FromArgb(200, 60, 40) Then
                    b.ForeColor = c.AccentFore
                Else
                    b.BackColor = c.ButtonBack
                    b.ForeColor = c.ButtonFore
                    b.FlatStyle = FlatStyle.Flat
                    b.FlatAppearance.BorderColor = c.TextBoxBorder
                    b.FlatAppearance.MouseOverBackColor = c.MenuHighlight
                End If
            ElseIf TypeOf ctrl Is Label Then
                Dim lbl = CType(ctrl, Label)
                ' Only labels whose text is exactly (0,120,212) are recoloured to the theme
                ' accent; every other label gets LabelFore.
                If lbl.ForeColor = Color.FromArgb(0, 120, 212) Then
                    lbl.ForeColor = c.Accent
                Else
                    lbl.ForeColor = c.LabelFore
                End If
            ElseIf TypeOf ctrl Is CheckBox Then
                CType(ctrl, CheckBox).ForeColor = c.LabelFore
            ElseIf TypeOf ctrl Is Panel AndAlso ctrl.Name <> "_splitBar" Then
                ' Panels get only a background; their children are styled by the recursion below.
                CType(ctrl, Panel).BackColor = c.PanelBack
            ElseIf TypeOf ctrl Is GroupBox Then
                CType(ctrl, GroupBox).ForeColor = c.GroupBoxFore
            ElseIf TypeOf ctrl Is NumericUpDown Then
                Dim nud = CType(ctrl, NumericUpDown)
                nud.BackColor = c.TextBoxBack
                nud.ForeColor = c.TextBoxFore
            ElseIf TypeOf ctrl Is ComboBox Then
                Dim cb = CType(ctrl, ComboBox)
                cb.BackColor = c.TextBoxBack
                cb.ForeColor = c.TextBoxFore
            ElseIf TypeOf ctrl Is TreeView Then
                Dim tv = CType(ctrl, TreeView)
                tv.BackColor = c.ControlBack
                tv.ForeColor = c.ControlFore
                ' The border is removed so the tree blends into its container.
                tv.BorderStyle = BorderStyle.None
            ElseIf TypeOf ctrl Is Panel AndAlso ctrl.Name = "_splitBar" Then
                ctrl.BackColor = c.MenuBorder
            End If

            ' Recursion runs for every control that has children, whichever branch matched above.
            If ctrl.HasChildren Then
                ApplyControls(CType(ctrl, Control), c)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets cell, header and alternate-row styles with new Segoe UI fonts on each call.
    ''' EnableHeadersVisualStyles is set to False because WinForms only uses custom header colours
    ''' when header visual styles are off.
    ''' </summary>
    Private Sub StyleGrid(grid As DataGridView, c As ThemeColors)
        grid.BackgroundColor = c.GridBack
        grid.GridColor = c.GridBorderColor
        grid.DefaultCellStyle.BackColor = c.GridBack
        grid.DefaultCellStyle.ForeColor = c.GridFore
        grid.DefaultCellStyle.SelectionBackColor = c.GridSelectionBack
        grid.DefaultCellStyle.SelectionForeColor = c.GridSelectionFore
        grid.DefaultCellStyle.Font = New Font("Segoe UI", 9.5F)
        grid.ColumnHeadersDefaultCellStyle.BackColor = c.GridHeaderBack
        grid.ColumnHeadersDefaultCellStyle.ForeColor = c.GridHeaderFore
        grid.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        ' Header selection colours equal the normal ones, so a selected column header looks
        ' unchanged.
        grid.ColumnHeadersDefaultCellStyle.SelectionBackColor = c.GridHeaderBack
        grid.ColumnHeadersDefaultCellStyle.SelectionForeColor = c.GridHeaderFore
        grid.EnableHeadersVisualStyles = False
        grid.BorderStyle = BorderStyle.None
        ' Row headers are hidden on every grid styled this way.
        grid.RowHeadersVisible = False
        grid.AlternatingRowsDefaultCellStyle.BackColor = c.GridAltRow
        ' Alternate rows carry their own selection colours so that selected alternate rows look
        ' the same as other selected rows.
        grid.AlternatingRowsDefaultCellStyle.SelectionBackColor = c.GridSelectionBack
        grid.AlternatingRowsDefaultCellStyle.SelectionForeColor = c.GridSelectionFore
    End Sub

    ''' <summary>
    ''' The renderer receives the colour set as it is at this moment, so a later theme change needs
    ''' another Apply to reach the menu.
    ''' </summary>
    Private Sub StyleMenu(ms As MenuStrip, c As ThemeColors)
        ms.BackColor = c.MenuBack
        ms.ForeColor = c.MenuFore
        ms.Renderer = New ThemeMenuRenderer(c)
        ms.Padding = New Padding(4, 2, 0, 2)
    End Sub

    ''' <summary>
    ''' Refresh all icon images in a MenuStrip to match the current theme colors.
    ''' </summary>
    Public Sub RefreshMenuIcons(ms As MenuStrip)
        ' Uses _colors directly, so a theme must already be set or GetColors called. Every
        ' top-level item must be a ToolStripMenuItem, since the loop variable is typed that way.
        Dim c = _colors ' current palette colors
        For Each item As ToolStripMenuItem In ms.Items
            RefreshMenuItemIcons(item, c)
        Next
    End Sub

    ''' <summary>
    ''' Refresh tray context menu icons (tag-char based).
    ''' </summary>
    Public Sub RefreshTrayIcons(ctx As ContextMenuStrip)
        ' Starts a recursive walk over the tray menu's items.
        RefreshTrayIconsCore(ctx.Items)
    End Sub

    ''' <summary>
    ''' Walks items and submenus depth-first. Non-menu items such as separators are skipped by the
    ''' TypeOf test, and icons are built from a Char stored in Tag.
    ''' </summary>
    Private Sub RefreshTrayIconsCore(items As ToolStripItemCollection)
        ' Tray uses a fixed icon color, independent of the theme
        Dim neutral = Color.FromArgb(0, 120, 212)
        For Each item As Object In items
            If TypeOf item Is ToolStripMenuItem Then
                Dim mi = CType(item, ToolStripMenuItem)
                If mi.Tag IsNot Nothing AndAlso TypeOf mi.Tag Is Char Then
                    ' The old image is disposed only when a replacement is assigned, so repeated
                    ' refreshes do not keep the previous bitmaps and no item keeps a disposed one.
                    If mi.Image IsNot Nothing Then mi.Image.Dispose()
                    mi.Image = IconHelper.Create(CChar(mi.Tag), 16, neutral, 0.7F)
                End If
                If mi.HasDropDownItems Then
                    RefreshTrayIconsCore(mi.DropDownItems)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like RefreshMenuIcons for a context menu, but skips items that are not menu items. It
    ''' also reads _colors directly.
    ''' </summary>
    Public Sub RefreshContextIcons(ctx As ContextMenuStrip)
        Dim c = _colors
        For Each item As Object In ctx.Items
            If TypeOf item Is ToolStripMenuItem Then
                RefreshMenuItemIcons(CType(item, ToolStripMenuItem), c)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disposes and clears the item's image, refreshes its submenus, and then builds a new icon
    ''' only when Tag holds a Char. Items without one end with no image.
    ''' </summary>
    Private Sub RefreshMenuItemIcons(item As ToolStripMenuItem, c As ThemeColors)
        If item.Image IsNot Nothing Then
            item.Image.Dispose()
            item.Image = Nothing
        End If

        ' MenuIconNeutral is not read here; every icon takes the accent icon colour.
        Dim iconColor = c.MenuIconAccent

        ' Recursive: refresh children first
        For Each sub_ As Object In item.DropDownItems
            If TypeOf sub_ Is ToolStripMenuItem Then
                RefreshMenuItemIcons(CType(sub_, ToolStripMenuItem), c)
            End If
        Next

        If item.Tag IsNot Nothing AndAlso TypeOf item.Tag Is Char Then
            item.Image = IconHelper.Create(CChar(item.Tag), 16, iconColor, 0.7F)
        End If
    End Sub

    ''' <summary>
    ''' Each status item gets StatusFore set directly along with the strip, and the sizing grip is
    ''' hidden.
    ''' </summary>
    Private Sub StyleStatus(ss As StatusStrip, c As ThemeColors)
        ss.BackColor = c.StatusBack
        ss.ForeColor = c.StatusFore
        ss.SizingGrip = False
        For Each lbl As ToolStripItem In ss.Items
            lbl.ForeColor = c.StatusFore
        Next
    End Sub

    ''' <summary>
    ''' Tool strips share the menu colours and the same renderer type, built from the current set.
    ''' </summary>
    Private Sub StyleToolStrip(ts As ToolStrip, c As ThemeColors)
        ts.BackColor = c.MenuBack
        ts.ForeColor = c.MenuFore
        ts.Renderer = New ThemeMenuRenderer(c)
    End Sub

    ''' <summary>
    ''' Reads _colors directly, so a theme must already be set or GetColors called first.
    ''' </summary>
    Public Function GetStrengthBarBack() As Color
        Return _colors.StrengthBarBack
    End Function

End Module
