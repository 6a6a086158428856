' Stand-in for the Krypton ribbon (Krypton.Ribbon), written for this project: the tabs, groups,
' lines and buttons fenriZa builds, holding only the members it calls. KryptonRibbon.vb paints them.
Imports System
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Krypton.Ribbon

    Public Enum GroupButtonType
        Push
        Split
        DropDown
    End Enum

    Public Enum QATLocation
        Above
        Below
        Hidden
    End Enum

    ''' <summary>
    ''' Base of every ribbon part: it knows its parent, so a change anywhere repaints the ribbon.
    ''' </summary>
    Public MustInherit Class KryptonRibbonElement
        Friend Parent As Object

        Friend Sub Changed()
            If TypeOf Parent Is KryptonRibbonElement Then
                DirectCast(Parent, KryptonRibbonElement).Changed()
            ElseIf TypeOf Parent Is Control Then
                DirectCast(Parent, Control).Invalidate()
            End If
        End Sub
    End Class

    ''' <summary>A list that makes its owner the parent of each added item and repaints on change.</summary>
    Public Class KryptonRibbonCollection(Of T As KryptonRibbonElement)
        Inherits Collection(Of T)
        Private ReadOnly _owner As Object

        Friend Sub New(owner As Object)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            item.Parent = _owner
            Refresh()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Refresh()
        End Sub

        Private Sub Refresh()
            If TypeOf _owner Is KryptonRibbonElement Then
                DirectCast(_owner, KryptonRibbonElement).Changed()
            ElseIf TypeOf _owner Is Control Then
                DirectCast(_owner, Control).Invalidate()
            End If
        End Sub
    End Class

    Public Class KryptonRibbonTab
        Inherits KryptonRibbonElement
        Private _text As String = ""
        Public ReadOnly Groups As KryptonRibbonCollection(Of KryptonRibbonGroup)

        Public Sub New()
            Groups = New KryptonRibbonCollection(Of KryptonRibbonGroup)(Me)
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Changed()
            End Set
        End Property
    End Class

    ''' <summary>A group: its caption and the lines containers laid out left to right.</summary>
    Public Class KryptonRibbonGroup
        Inherits KryptonRibbonElement
        Private _text As String = ""
        Public ReadOnly Items As KryptonRibbonCollection(Of KryptonRibbonGroupLines)

        Public Sub New()
            Items = New KryptonRibbonCollection(Of KryptonRibbonGroupLines)(Me)
        End Sub

        Public Property TextLine1 As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Changed()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Shows its buttons large when the ribbon is wide enough, otherwise small, stacked three high.
    ''' </summary>
    Public Class KryptonRibbonGroupLines
        Inherits KryptonRibbonElement
        Public ReadOnly Items As KryptonRibbonCollection(Of KryptonRibbonGroupButton)

        Public Sub New()
            Items = New KryptonRibbonCollection(Of KryptonRibbonGroupButton)(Me)
        End Sub
    End Class

    ''' <summary>The tooltip a ribbon button shows: the heading, then the description if any.</summary>
    Public Class ToolTipValues
        Public Property EnableToolTips As Boolean
        Public Property Heading As String = ""
        Public Property Description As String = ""
    End Class

    Public Class KryptonRibbonGroupButton
        Inherits KryptonRibbonElement
        Private _text1 As String = ""
        Private _text2 As String = ""
        Private _large, _small As Image
        Private _type As GroupButtonType = GroupButtonType.Push
        Private _enabled As Boolean = True
        Private _visible As Boolean = True

        Public Property Tag As Object
        ''' <summary>Only kept: the caller opens the menu itself from the DropDown event.</summary>
        Public Property ContextMenuStrip As ContextMenuStrip
        Public ReadOnly Property ToolTipValues As New ToolTipValues
        Public Event Click As EventHandler
        ''' <summary>Raised by a DropDown button, or by the arrow part of a Split button.</summary>
        Public Event DropDown As EventHandler

        Public Property TextLine1 As String
            Get
                Return _text1
            End Get
            Set(value As String)
                _text1 = value
                Changed()
            End Set
        End Property

        Public Property TextLine2 As String
            Get
                Return _text2
            End Get
            Set(value As String)
                _text2 = value
                Changed()
            End Set
        End Property

        Public Property ImageLarge As Image
            Get
                Return _large
            End Get
            Set(value As Image)
                _large = value
                Changed()
            End Set
        End Property

        Public Property ImageSmall As Image
            Get
                Return _small
            End Get
            Set(value As Image)
                _small = value
                Changed()
            End Set
        End Property

        Public Property ButtonType As GroupButtonType
            Get
                Return _type
            End Get
            Set(value As GroupButtonType)
                _type = value
                Changed()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Sub PerformDropDown()
            RaiseEvent DropDown(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class RibbonAppButton
        Public Property AppButtonVisible As Boolean = True
    End Class

    Public Class RibbonShortcuts
        Public Property ToggleKeyboardAccess1 As Keys = Keys.Alt Or Keys.Menu
        Public Property ToggleKeyboardAccess2 As Keys = Keys.F10
    End Class

End Namespace
