''' <summary>
''' A serializable record of three strings, Name, DisplayFields and ValueFields, stored as items of
''' afFilterTreeFieldsCollection, which matches items by Name ignoring case.
''' </summary>
<Serializable()> _
Public Class afFilterTreeField
#Region " Class Member Declarations "
	Dim gDisplayFields As String
	Dim gValueFields As String
	Dim gName As String
#End Region


	Public Property DisplayFields As String
		Get
			Return gDisplayFields
		End Get
		Set(ByVal value As String)
			gDisplayFields = value
		End Set
	End Property

	Public Property ValueFields As String
		Get
			Return gValueFields
		End Get
		Set(ByVal value As String)
			gValueFields = value
		End Set
	End Property

	Public Property Name As String
		Get
			Return gName
		End Get
		Set(ByVal value As String)
			gName = value
		End Set
	End Property

End Class
