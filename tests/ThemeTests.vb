' Checks how themes are kept and how colours are chosen, through MainForm's theme menu and
' ThemeManager's shared state. Choose clicks the theme menu item whose Tag matches, and the test
' then expects the choice in settings.json. Both tests put ThemeManager back to Office2010Blue in
' a Finally, because the current theme is static and carries over into every later test.
Imports System.Drawing

''' <summary>Themes through the ribbon's theme drop-down, then ThemeManager's choice of colours.</summary>
Public Class ThemeTests
    Private Shared Sub Choose(form As MainForm, tag As String)
        ' First throws if no item carries the tag; an item without a Tag simply compares as
        ' unequal.
        DirectCast(Ui.GetField(form, "_themeCtx"), ContextMenuStrip).Items.Cast(Of ToolStripItem)().First(Function(i) CStr(i.Tag) = tag).PerformClick()
    End Sub

    <Fact>
    Public Sub ChosenThemeOrCustomColoursAreKeptAndAppliedAtTheNextStart()
        Try
            EntryTests.WithVault({},
                Sub(form)
                    Choose(form, "Office2010Black")
                    Assert.Equal("Office2010Black", SettingsService.Load().ThemeName)
                    Assert.Equal(ThemeManager.GetColors().FormBack, form.BackColor)
                    ' Queued before choosing Custom, which opens ThemeCustomForm; resetting to
                    ' dark and pressing OK is what makes the custom colours equal
                    ' Office2010Black's base set below.
                    Ui.Answer(Of ThemeCustomForm)(Sub(f)
                                                      Ui.Find(Of Button)(f, "btnResetDark").PerformClick()
                                                      Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                                  End Sub)
                    Choose(form, "Custom")
                    Assert.Equal("Custom", SettingsService.Load().ThemeName)
                    ' The next start: MainForm's constructor takes the theme from settings.json.
                    ThemeManager.SetTheme("Office2013White")
                    Using again As New MainForm()
                        Assert.Equal("Custom", ThemeManager.CurrentThemeName)
                        Assert.Equal(ThemeManager.GetBaseColors("Office2010Black").FormBack.ToArgb(), again.BackColor.ToArgb())
                        Assert.True(ThemeManager.IsDark)
                    End Using
                    ' A pure white background is kept like any other colour.
                    Dim white = ThemeManager.GetBaseColors("Office2010Black")
                    ' Round trip of a white background: saved into an AppSettings, the theme
                    ' changed, then loaded back, and it must still be white.
                    white.FormBack = Color.White
                    ThemeManager.SetCustomColors(white)
                    Dim saved = SettingsService.Load()
                    ThemeManager.SaveCustomToSettings(saved)
                    ThemeManager.SetTheme("Office2010Black")
                    ThemeManager.LoadCustomFromSettings(saved)
                    Assert.Equal(Color.White.ToArgb(), ThemeManager.GetColors().FormBack.ToArgb())
                End Sub)
        Finally
            ThemeManager.SetTheme("Office2010Blue")
        End Try
    End Sub

    <Fact>
    Public Sub ModesGiveTheirOwnColoursAndAnUnknownNameFallsBackToBlue()
        Try
            ThemeManager.SetTheme("Office2010Black")
            Dim black = ThemeManager.GetColors()
            Assert.True(ThemeManager.IsDark)
            ThemeManager.SetTheme("Office2013White")
            Assert.False(ThemeManager.IsDark)
            Assert.NotEqual(black.FormBack, ThemeManager.GetColors().FormBack)
            Assert.NotEqual(black.ControlFore, ThemeManager.GetColors().ControlFore)
            ' A name that matches no theme falls back to Office2010Blue and its base colours.
            ThemeManager.SetTheme("Κάτι άγνωστο")
            Assert.Equal("Office2010Blue", ThemeManager.CurrentThemeName)
            Assert.Equal(ThemeManager.GetBaseColors("Office2010Blue").FormBack, ThemeManager.GetColors().FormBack)
        Finally
            ThemeManager.SetTheme("Office2010Blue")
        End Try
    End Sub
End Class
