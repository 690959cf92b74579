Option Strict On

Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections

#Region " Class Serialization "

Public Class Serialization

	Private Shared gHashTable As New Hashtable

	Public Shared Function SerializeObject(pObject As Object) As String

		Using pStringWriter As New StringWriter
			Dim posType = pObject.GetType()
			Dim xs = New XmlSerializer(posType, New Type() {GetType(String())})
			xs.Serialize(pStringWriter, pObject)

			Return pStringWriter.ToString
		End Using

	End Function

	Public Shared Function DeSerializeObject(pSerializedString As String, pType As Type) As Object

		If Not gHashTable.ContainsKey(pType.Name) Then
			Dim xs = New XmlSerializer(pType, New Type() {GetType(String())})
			gHashTable.Add(pType.Name, xs)
		End If
		Dim poTextReader As New StringReader(pSerializedString)
		Return DirectCast(gHashTable(pType.Name), XmlSerializer).Deserialize(poTextReader)

	End Function

End Class

#End Region
