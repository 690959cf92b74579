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
			Dim xs As XmlSerializer
			SyncLock gHashTable
				If Not gHashTable.ContainsKey(posType) Then
					gHashTable.Add(posType, New XmlSerializer(posType, New Type() {GetType(String())}))
				End If
				xs = DirectCast(gHashTable(posType), XmlSerializer)
			End SyncLock
			xs.Serialize(pStringWriter, pObject)

			Return pStringWriter.ToString
		End Using

	End Function

	Public Shared Function DeSerializeObject(pSerializedString As String, pType As Type) As Object

		Dim poSerializer As XmlSerializer
		SyncLock gHashTable
			If Not gHashTable.ContainsKey(pType) Then
				Dim xs = New XmlSerializer(pType, New Type() {GetType(String())})
				gHashTable.Add(pType, xs)
			End If
			poSerializer = DirectCast(gHashTable(pType), XmlSerializer)
		End SyncLock
		Dim poTextReader As New StringReader(pSerializedString)
		Return poSerializer.Deserialize(poTextReader)

	End Function

End Class

#End Region
