' Carries a ButtonType value plus two settable flags, Handled and ShowDialog, as EventArgs data
' for event handlers.
Namespace Controls.Utils.afDataNavigator
	Public Class DataNavigatorEventArgs
		Inherits EventArgs

		Private gButtonType As ButtonType
		Public Property ButtonType() As ButtonType
			Get
				Return gButtonType
			End Get
			Set(ByVal value As ButtonType)
				gButtonType = value
			End Set
		End Property

		Private gHandled As Boolean
		Public Property Handled() As Boolean
			Get
				Return gHandled
			End Get
			Set(ByVal value As Boolean)
				gHandled = value
			End Set
		End Property

		''' <summary>
		''' Starts True, unlike Handled, which starts False, so a handler has to set it to False
		''' explicitly.
		''' </summary>
		Private gShowDialog As Boolean = True
		Public Property ShowDialog() As Boolean
			Get
				Return gShowDialog
			End Get
			Set(ByVal value As Boolean)
				gShowDialog = value
			End Set
		End Property

	End Class
End Namespace
