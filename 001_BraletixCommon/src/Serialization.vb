Option Strict On

Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections

#Region " Class Serialization "

Public Class Serialization

	''' <summary>
	''' Maps each Type to its XmlSerializer. It is shared by all threads, so every access goes
	''' through the SyncLock in GetSerializer.
	''' </summary>
	Private Shared gHashTable As New Hashtable

	Public Shared Function SerializeObject(pObject As Object) As String

		Using pStringWriter As New StringWriter
			' The serializer is chosen by the object's runtime type, so pObject must not be
			' Nothing. The same type must be passed to DeSerializeObject to read the text back.
			GetSerializer(pObject.GetType()).Serialize(pStringWriter, pObject)

			Return pStringWriter.ToString
		End Using

	End Function

	Public Shared Function DeSerializeObject(pSerializedString As String, pType As Type) As Object

		Dim poTextReader As New StringReader(pSerializedString)
		Return GetSerializer(pType).Deserialize(poTextReader)

	End Function

	' A serializer made with extra types is not cached by the framework, so one is kept per type.
	Private Shared Function GetSerializer(pType As Type) As XmlSerializer
		' Checking and adding under one lock stops two threads from both adding the same type,
		' which would make Hashtable.Add throw on the duplicate key.
		SyncLock gHashTable
			If Not gHashTable.ContainsKey(pType) Then
				' Each serializer is also told about String arrays, so members typed as Object can
				' hold one.
				gHashTable.Add(pType, New XmlSerializer(pType, New Type() {GetType(String())}))
			End If
			Return DirectCast(gHashTable(pType), XmlSerializer)
		End SyncLock
	End Function

End Class

#End Region
