Imports System.ComponentModel
Imports System.Windows.Forms
Imports Krypton.Ribbon

''' <summary>
''' Wraps a KryptonRibbonGroupButton and forwards each member to it. Every member accepts a Nothing
''' Inner: getters then return an empty or default value and setters do nothing.
''' </summary>
Public Class RibbonButton
	Public ReadOnly Inner As KryptonRibbonGroupButton

	Public Sub New(btn As KryptonRibbonGroupButton)
		Inner = btn
	End Sub

	Public Property Text As String
		Get
			' Also maps a Nothing TextLine1 to an empty string, so callers never get Nothing.
			Return If(Inner Is Nothing, "", If(Inner.TextLine1, ""))
		End Get
		Set(value As String)
			If Inner IsNot Nothing Then Inner.TextLine1 = value
		End Set
	End Property

	Public Property Enabled As Boolean
		Get
			' Reports False when there is no inner button, even though nothing disabled it.
			Return Inner IsNot Nothing AndAlso Inner.Enabled
		End Get
		Set(value As Boolean)
			If Inner IsNot Nothing Then Inner.Enabled = value
		End Set
	End Property

	Public Property Visible As Boolean
		Get
			Return Inner IsNot Nothing AndAlso Inner.Visible
		End Get
		Set(value As Boolean)
			If Inner IsNot Nothing Then Inner.Visible = value
		End Set
	End Property

	Public Property ButtonType As GroupButtonType
		Get
			' Without an inner button this yields the enum's default value, 0.
			Return If(Inner Is Nothing, Nothing, Inner.ButtonType)
		End Get
		Set(value As GroupButtonType)
			If Inner IsNot Nothing Then Inner.ButtonType = value
		End Set
	End Property

	''' <summary>
	''' Handlers are attached straight to the inner button, so the sender they receive is the inner
	''' button, not this wrapper. This wrapper never raises Click itself.
	''' </summary>
	Public Custom Event Click As EventHandler
		AddHandler(value As EventHandler)
			If Inner IsNot Nothing Then AddHandler Inner.Click, value
		End AddHandler
		RemoveHandler(value As EventHandler)
			If Inner IsNot Nothing Then RemoveHandler Inner.Click, value
		End RemoveHandler
		RaiseEvent(sender As Object, e As EventArgs)
		End RaiseEvent
	End Event
	Public Property ContextMenuStrip As ContextMenuStrip
		Get
			Return If(Inner Is Nothing, Nothing, Inner.ContextMenuStrip)
		End Get
		Set(value As ContextMenuStrip)
			If Inner IsNot Nothing Then Inner.ContextMenuStrip = value
		End Set
	End Property
	Public Property Tag As Object
		Get
			Return If(Inner Is Nothing, Nothing, Inner.Tag)
		End Get
		Set(value As Object)
			If Inner IsNot Nothing Then Inner.Tag = value
		End Set
	End Property

End Class
