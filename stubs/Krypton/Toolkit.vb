' Stand-in for the Krypton toolkit (Krypton.Toolkit), written for this project: only the members
' fenriZa calls, because NuGet does not serve the real package here.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Namespace Krypton.Toolkit

    ''' <summary>The built-in palettes ThemeManager.BuildThemes offers.</summary>
    Public Enum PaletteMode
        Office2010Blue
        Office2010Silver
        Office2010Black
        Office2013White
        Microsoft365Blue
        Microsoft365Silver
        Microsoft365Black
        VisualStudio2010Render2010
        ProfessionalSystem
    End Enum

    Public Enum PaletteState
        Normal
        Pressed
    End Enum

    Public Enum PaletteBackStyle
        FormMain
        ControlClient
        PanelClient
        ButtonCommand
        ButtonStandalone
        ContextMenuItemHighlight
        InputControlStandalone
        GridBackgroundSheet
        GridHeaderColumnSheet
    End Enum

    Public Enum PaletteContentStyle
        LabelNormalPanel
        ContextMenuItemTextStandard
        InputControlStandalone
        ButtonStandalone
        GridDataCellSheet
        GridHeaderColumnSheet
    End Enum

    Public Enum PaletteBorderStyle
        GridDataCellSheet
        ButtonStandalone
        InputControlStandalone
        SeparatorHighProfile
    End Enum

    ''' <summary>
    ''' One palette: four base colours (form background, control background, text, accent) from
    ''' which every asked style and state is worked out.
    ''' </summary>
    Public Class PaletteBase
        Friend ReadOnly FormBack, ControlBack, Text, Accent As Color

        Friend Sub New(formBack As Color, controlBack As Color, text As Color, accent As Color)
            Me.FormBack = formBack
            Me.ControlBack = controlBack
            Me.Text = text
            Me.Accent = accent
        End Sub

        ''' <summary>Mixes amount (0..1) of b into a.</summary>
        Friend Shared Function Mix(a As Color, b As Color, amount As Single) As Color
            Return Color.FromArgb(CInt(a.R + (CInt(b.R) - a.R) * amount), CInt(a.G + (CInt(b.G) - a.G) * amount), CInt(a.B + (CInt(b.B) - a.B) * amount))
        End Function

        ''' <summary>
        ''' In this stub every style's colour is mixed from four base colours and Pressed always
        ''' gives the accent, unlike Krypton's palettes, which keep separate colours for each style
        ''' and state.
        ''' </summary>
        Public Function GetBackColor1(style As PaletteBackStyle, state As PaletteState) As Color
            Dim c As Color
            Select Case style
                Case PaletteBackStyle.FormMain : c = FormBack
                Case PaletteBackStyle.ButtonCommand : Return Accent
                Case PaletteBackStyle.ButtonStandalone, PaletteBackStyle.GridHeaderColumnSheet : c = Mix(ControlBack, FormBack, 0.5F)
                Case PaletteBackStyle.ContextMenuItemHighlight : c = Mix(ControlBack, Accent, 0.3F)
                Case Else : c = ControlBack
            End Select
            ' Pressed shows the accent, so it always differs from the normal background.
            Return If(state = PaletteState.Pressed, Accent, c)
        End Function

        ''' <summary>
        ''' This stub ignores both style and state and always returns the one text colour, unlike
        ''' Krypton's palettes, which give text colours that depend on the style and state asked
        ''' for.
        ''' </summary>
        Public Function GetContentShortTextColor1(style As PaletteContentStyle, state As PaletteState) As Color
            Return Text
        End Function

        ''' <summary>
        ''' State is ignored in this stub, and style only picks a 45% or 25% mix of text into the
        ''' control background, unlike Krypton's palettes, which vary border colours by style and
        ''' state.
        ''' </summary>
        Public Function GetBorderColor1(style As PaletteBorderStyle, state As PaletteState) As Color
            Return Mix(ControlBack, Text, If(style = PaletteBorderStyle.SeparatorHighProfile, 0.45F, 0.25F))
        End Function
    End Class

    ''' <summary>
    ''' Holds the global palette mode; every instance shares it, as in Krypton.
    ''' </summary>
    Public Class KryptonManager
        Private Shared _mode As PaletteMode = PaletteMode.Office2010Blue

        Public Property GlobalPaletteMode As PaletteMode
            Get
                Return _mode
            End Get
            Set(value As PaletteMode)
                _mode = value
            End Set
        End Property

        ''' <summary>A fresh palette for the current global mode.</summary>
        Public Shared ReadOnly Property CurrentGlobalPalette As PaletteBase
            Get
                Select Case _mode
                    Case PaletteMode.Office2010Silver : Return Pal(233, 237, 241, 248, 249, 250, 59, 59, 59, 112, 142, 180)
                    Case PaletteMode.Office2010Black : Return Pal(56, 56, 56, 79, 79, 79, 235, 235, 235, 234, 151, 48)
                    Case PaletteMode.Office2013White : Return Pal(250, 250, 250, 255, 255, 255, 68, 68, 68, 43, 87, 154)
                    Case PaletteMode.Microsoft365Blue : Return Pal(214, 228, 245, 240, 245, 252, 40, 40, 40, 0, 120, 212)
                    Case PaletteMode.Microsoft365Silver : Return Pal(225, 228, 232, 243, 244, 246, 45, 45, 45, 96, 110, 130)
                    Case PaletteMode.Microsoft365Black : Return Pal(37, 37, 38, 51, 51, 55, 241, 241, 241, 0, 122, 204)
                    Case PaletteMode.VisualStudio2010Render2010 : Return Pal(188, 199, 216, 233, 236, 238, 30, 30, 30, 229, 195, 101)
                    Case PaletteMode.ProfessionalSystem : Return New PaletteBase(SystemColors.Control, SystemColors.Window, SystemColors.ControlText, SystemColors.Highlight)
                    Case Else : Return Pal(207, 221, 238, 227, 235, 245, 30, 57, 91, 61, 123, 196)
                End Select
            End Get
        End Property

        Private Shared Function Pal(ParamArray v As Integer()) As PaletteBase
            Return New PaletteBase(Color.FromArgb(v(0), v(1), v(2)), Color.FromArgb(v(3), v(4), v(5)), Color.FromArgb(v(6), v(7), v(8)), Color.FromArgb(v(9), v(10), v(11)))
        End Function
    End Class

    ''' <summary>A header button shown on the ribbon's tab row.</summary>
    Public Class ButtonSpecAny
        Public Property Text As String
        Public Property ToolTipTitle As String
        Public Property Image As Image
        Public Property Tag As Object
        Public Event Click As EventHandler

        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
