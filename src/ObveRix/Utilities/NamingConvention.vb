' Defines a numbered naming convention and a list preloaded with three of them, whose descriptions
' come from resources.
Option Explicit On
Option Strict On
Option Infer On

Namespace ObveRix.Utilities

	Public Class NamingConvention

		Private _index As Integer
		Private _description As String

		''' <summary>
		''' Friend constructors mean only this assembly can create conventions or the preset list.
		''' </summary>
		Friend Sub New(ByVal index As Integer, ByVal description As String)
			Me.Index = index
			Me.Description = description
		End Sub

		Public Property Index As Integer
			Get
				Return _index
			End Get
			Set(value As Integer)
				_index = value
			End Set
		End Property

		Public Property Description As String
			Get
				Return _description
			End Get
			Set(value As String)
				_description = value
			End Set
		End Property

	End Class

	Public Class NamingConventions
		Inherits ArrayList

		Friend Sub New()
			' Each entry's Index equals its position in the list, so a convention number can be
			' used directly as the list index.
			MyBase.Add(New NamingConvention(0, My.Resources.NamingConvention0))
			MyBase.Add(New NamingConvention(1, My.Resources.NamingConvention1))
			MyBase.Add(New NamingConvention(2, My.Resources.NamingConvention2))
		End Sub

	End Class

End Namespace
