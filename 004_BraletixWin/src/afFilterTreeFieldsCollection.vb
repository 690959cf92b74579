' A typed, serializable list of afFilterTreeField items, matched by Name under invariant,
' case-insensitive comparison. Add drops the first entry with the same name, and AddRange creates
' fields from trimmed strings through that Add. The attributes let a property grid expand the
' collection and keep it out of localization.
Imports System
Imports System.ComponentModel
Imports System.Collections

<Serializable(), ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter)), Localizable(False)> _
Public Class afFilterTreeFieldsCollection
	Inherits CollectionBase

	Default Public Property Item(ByVal index As Integer) As afFilterTreeField
		Get
			Return CType(Me.List.Item(index), afFilterTreeField)
		End Get
		Set(ByVal Value As afFilterTreeField)
			List.Item(index) = Value
		End Set
	End Property

	Public Function Add(ByVal afFilterTreeField As afFilterTreeField) As Integer
		' An entry whose Name equals the new one, ignoring case, is removed before appending,
		' so re-adding that name moves it to the end of the list.
		If Contains(afFilterTreeField.Name) Then
			For Each preEx As afFilterTreeField In Me
				If String.Equals(preEx.Name, afFilterTreeField.Name, StringComparison.InvariantCultureIgnoreCase) Then
					Me.Remove(preEx)
					' Leaving the loop at once avoids going on to enumerate a list that was just
					' modified, which would throw.
					Exit For
				End If
			Next
		End If
		Return Me.List.Add(afFilterTreeField)
	End Function

	Public Sub AddRange(ByVal FieldName() As String)
		Dim gAFFilterTreeField As afFilterTreeField
		For Each Field As String In FieldName
			gAFFilterTreeField = New afFilterTreeField
			' Names are trimmed, so " Foo" and "foo" match in Add, and the later one stays at the
			' end.
			gAFFilterTreeField.Name = Field.Trim
			Me.Add(gAFFilterTreeField)
		Next
	End Sub

	Public Function Contains(ByVal FieldName As String) As Boolean
		For Each fi As afFilterTreeField In Me
			' Entries whose Name is Nothing are skipped, and a FieldName of Nothing never matches.
			If (Not (fi.Name Is Nothing) AndAlso fi.Name.Equals(FieldName, StringComparison.InvariantCultureIgnoreCase)) Then
				Return True
			End If
		Next
		Return False
	End Function

	Public Sub Remove(ByVal afFilterTreeField As afFilterTreeField)
		Me.List.Remove(afFilterTreeField)
	End Sub

End Class
