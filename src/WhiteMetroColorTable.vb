''' <summary>
''' Plain white colour table for menus. MenuBackground is not a ProfessionalColorTable member; it
''' is declared here as Overridable so derived tables can change it.
''' </summary>
Public Class WhiteMetroColorTable
    Inherits ProfessionalColorTable

    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overridable ReadOnly Property MenuBackground As Color
        Get
            Return Color.White
        End Get
    End Property

End Class
