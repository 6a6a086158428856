Imports System.Drawing

''' <summary>
''' Carries no logic: both strings start as Nothing until whatever builds the theme list assigns
''' them.
''' </summary>
Public Class ThemeEntry
    Public Property Name As String

    Public Property DisplayName As String

    ''' <summary>
    ''' Until set, this holds the enum's zero value rather than a deliberately chosen palette.
    ''' </summary>
    Public Property Mode As Krypton.Toolkit.PaletteMode
End Class

''' <summary>
''' Each colour is an independent auto-property with no default or fallback, so any colour left
''' unassigned stays Color.Empty instead of borrowing from a related field.
''' </summary>
Public Class ThemeColors
    ' ── Form & general ──
    Public Property FormBack As Color
    Public Property ControlBack As Color
    Public Property ControlFore As Color
    Public Property Accent As Color
    Public Property AccentFore As Color

    ' ── Grid ──
    Public Property GridBack As Color
    Public Property GridFore As Color
    Public Property GridHeaderBack As Color
    Public Property GridHeaderFore As Color
    ''' <summary>
    ''' The selection pair is separate from Accent and AccentFore, so changing the accent does not
    ''' recolour grid selection.
    ''' </summary>
    Public Property GridSelectionBack As Color
    Public Property GridSelectionFore As Color
    Public Property GridBorderColor As Color
    ''' <summary>
    ''' Only a background is held for alternating rows; the class has no matching alternate-row
    ''' foreground.
    ''' </summary>
    Public Property GridAltRow As Color

    ' ── Menu ──
    Public Property MenuBack As Color
    Public Property MenuFore As Color
    Public Property MenuHighlight As Color
    Public Property MenuBorder As Color

    ' ── Status Strip ──
    Public Property StatusBack As Color
    Public Property StatusFore As Color

    ' ── TextBox ──
    Public Property TextBoxBack As Color
    Public Property TextBoxFore As Color
    Public Property TextBoxBorder As Color

    ' ── Labels ──
    Public Property LabelFore As Color
    Public Property SecondaryFore As Color

    ' ── Buttons ──
    Public Property ButtonBack As Color
    Public Property ButtonFore As Color

    ' ── Popups ──
    Public Property PopupBack As Color
    Public Property PopupBorder As Color
    Public Property PopupSelected As Color

    ' ── Separator ──
    Public Property SeparatorColor As Color

    ' ── Panels ──
    Public Property PanelBack As Color
    Public Property GroupBoxFore As Color

    ' ── Strength Bar ──
    Public Property StrengthBarBack As Color

    ' ── Menu Icon Colors ──
    Public Property MenuIconAccent As Color
    ''' <summary>
    ''' Nothing here links these two icon colours to Accent or MenuFore; each must be set
    ''' explicitly.
    ''' </summary>
    Public Property MenuIconNeutral As Color
End Class
