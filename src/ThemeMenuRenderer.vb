''' <summary>
''' ThemeMenuRenderer
''' ===================
''' A custom <see cref="ToolStripProfessionalRenderer"/> that paints context menus
''' using the active theme's <see cref="ThemeColors"/> instead of the OS default
''' menu colors.
'''
''' Without this renderer, context menus always use the system's light menu colors,
''' which clashes badly with dark themes — e.g. white text on white background when
''' the user hovers over a menu item.
'''
''' Usage:
'''   Dim r = New ThemeMenuRenderer(_colors)
'''   menu.Renderer = r
'''
''' The renderer overrides these drawing methods:
'''   - OnRenderMenuItemBackground : highlight for hovered/selected items
'''   - OnRenderToolStripBorder    : 1-px line along the bottom edge
'''   - OnRenderSeparator          : separator line colour
'''   - OnRenderImageMargin        : icon margin background
'''   - OnRenderItemText           : force MenuFore so text is always readable
''' </summary>
Public Class ThemeMenuRenderer
    Inherits ToolStripProfessionalRenderer

    Private ReadOnly _c As ThemeColors

    ''' <summary>Creates a renderer using the palette from <paramref name="colors"/>.</summary>
    Public Sub New(colors As ThemeColors)
        ' The same palette object feeds both the base renderer's colour table and the overrides
        ' below, so anything the base class still paints itself (such as drop-down panel
        ' backgrounds and item borders) matches what these overrides draw.
        MyBase.New(New ThemeColorTable(colors))
        _c = colors
    End Sub

    ' ── Item background (hover / selected / pressed) ─────────────────────
    Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
        ' Selected covers hover and keyboard focus, and Pressed covers an open submenu parent, so
        ' both get the highlight fill. The base implementation is never called, so the table's
        ' MenuItemSelected and gradient colours are not what fills items here.
        If e.Item.Selected OrElse e.Item.Pressed Then
            ' Highlighted item — use the menu highlight colour (accent/blue).
            Using b As New SolidBrush(_c.MenuHighlight)
                ' The rectangle starts at Point.Empty because item graphics are in the item's own
                ' coordinates, and it covers the whole item with a flat fill and no rounded edge.
                e.Graphics.FillRectangle(b, New Rectangle(Point.Empty, e.Item.Size))
            End Using
        Else
            ' Normal item — use the menu back colour to blend with the panel.
            Using b As New SolidBrush(_c.MenuBack)
                e.Graphics.FillRectangle(b, New Rectangle(Point.Empty, e.Item.Size))
            End Using
        End If
    End Sub

    ' ── Separator lines ───────────────────────────────────────────────────
    Protected Overrides Sub OnRenderSeparator(e As ToolStripSeparatorRenderEventArgs)
        Using p As New Pen(_c.SeparatorColor, 1.0F)
            ' The line sits at the vertical middle using integer division, e.g. a separator 7 px
            ' tall is drawn at y = 7 \ 2 = 3 and spans the full item width.
            e.Graphics.DrawLine(p, 0, e.Item.Height \ 2, e.Item.Width, e.Item.Height \ 2)
        End Using
    End Sub

    ' ── Bottom border line of the tool strip ──────────────────────────────
    Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
        Using p As New Pen(_c.MenuBorder, 1.0F)
            ' Height - 1 keeps the line on the last pixel row inside the bounds. For a strip 25 px
            ' tall the line lands at y = 24, while y = 25 would fall outside and be clipped. The
            ' base border is never drawn, so no other edges get a frame from this method.
            e.Graphics.DrawLine(p, 0, e.AffectedBounds.Height - 1, e.AffectedBounds.Width, e.AffectedBounds.Height - 1)
        End Using
    End Sub

    ' ── Icon margin (left strip of the menu) ─────────────────────────────
    Protected Overrides Sub OnRenderImageMargin(e As ToolStripRenderEventArgs)
        ' The whole margin is painted in the normal item colour, so icons sit on the same
        ' background as the text. The ImageMargin gradient colours in the table are not used on
        ' this path.
        Using b As New SolidBrush(_c.MenuBack)
            e.Graphics.FillRectangle(b, e.AffectedBounds)
        End Using
    End Sub

    ' ── Menu item text colour ─────────────────────────────────────────────
    Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
        ' Force the theme foreground so text is always readable.
        e.TextColor = _c.MenuFore
        ' TextColor must be set before the base call, because the base method draws the text with
        ' whatever colour the event args carry.
        MyBase.OnRenderItemText(e)
    End Sub

End Class

''' <summary>
''' ThemeColorTable
''' ==================
''' Maps ThemeColors to the ProfessionalColorTable used by Windows Forms
''' toolstrip rendering. Consumers should use ThemeMenuRenderer instead.
''' </summary>
Public Class ThemeColorTable
    Inherits ProfessionalColorTable

    ''' <summary>
    ''' A shared reference to the palette; every property below reads it when asked, so the table
    ''' has no colour state of its own.
    ''' </summary>
    Private ReadOnly _c As ThemeColors

    Public Sub New(colors As ThemeColors)
        _c = colors
    End Sub

    ' ── Menu frame border ─────────────────────────────────────────────────
    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return _c.MenuBorder
        End Get
    End Property

    ' ── Item border ───────────────────────────────────────────────────────
    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            ' The item border uses the same colour as the selected fill, so wherever the base
            ' renderer draws an item border it blends into the highlight instead of outlining it.
            Return _c.MenuHighlight
        End Get
    End Property

    ' ── Highlighted / selected item fill ─────────────────────────────────
    Public Overrides ReadOnly Property MenuItemSelected As Color
        Get
            Return _c.MenuHighlight
        End Get
    End Property

    ' ── The main menu strip background (MenuStrip control) ───────────────
    Public Overrides ReadOnly Property MenuStripGradientBegin As Color
        Get
            ' Begin and End both return the same colour, so the gradient the base renderer draws
            ' comes out as one flat colour.
            Return _c.MenuBack
        End Get
    End Property
    Public Overrides ReadOnly Property MenuStripGradientEnd As Color
        Get
            Return _c.MenuBack
        End Get
    End Property

    ' ── Drop-down panel background (ContextMenuStrip / MenuStrip dropdown)─
    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            ' Drop-down panels are painted by the base renderer from this value, because no
            ' override here replaces the panel background.
            Return _c.MenuBack
        End Get
    End Property

    ' ── Icon margin (left strip) ──────────────────────────────────────────
    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            ' Begin, Middle and End are all equal, so the margin gradient stays flat for any code
            ' that reads it from the table.
            Return _c.MenuBack
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return _c.MenuBack
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return _c.MenuBack
        End Get
    End Property

    ' ── Separators ────────────────────────────────────────────────────────
    Public Overrides ReadOnly Property SeparatorDark As Color
        Get
            ' Dark and Light return one colour, so the separator has no two-tone 3D look.
            Return _c.SeparatorColor
        End Get
    End Property
    Public Overrides ReadOnly Property SeparatorLight As Color
        Get
            Return _c.SeparatorColor
        End Get
    End Property

    ' ── Item hover/select gradient (we override this in the renderer instead
    '    but set it here too for code that reads from the table) ───────────
    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
        Get
            ' Selected and pressed gradient pairs return the same highlight at both ends, which
            ' keeps them a flat fill matching OnRenderMenuItemBackground.
            Return _c.MenuHighlight
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
        Get
            Return _c.MenuHighlight
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
        Get
            Return _c.MenuHighlight
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
        Get
            Return _c.MenuHighlight
        End Get
    End Property

End Class
