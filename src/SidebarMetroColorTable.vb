Imports Krypton.Toolkit
''' <summary>
''' Overrides the menu border, menu background and menu item border of the inherited colour table,
''' so menus drawn with this table show all three in plain white.
''' </summary>
Public Class SidebarMetroColorTable
    Inherits WhiteMetroColorTable
    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBackground As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            Return Color.White
        End Get
    End Property
End Class
