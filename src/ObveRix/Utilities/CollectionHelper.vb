' Reports whether a late-bound item lookup succeeds and yields a value.
Option Explicit On
Option Strict Off

Namespace ObveRix.Utilities

	Friend Module CollectionHelper

#Region "Functions"

		Public Function Exists(ByVal collection As Object, ByVal index As Object) As Boolean
			Try
				' Option Strict Off lets any object with an item member be passed; a missing
				' member, a bad index or a Nothing result gives False.
				Return collection.item(index) IsNot Nothing
			Catch ex As Exception
				Return False
			End Try
		End Function

#End Region

	End Module

End Namespace
