Imports System.Data.SqlClient

Namespace Global.Braletix.Common.Data

    ''' <summary>A stored procedure to run, with its parameters (names without "@").</summary>
    <Serializable()>
    Public Class afProcedureCall

        ''' <summary>
        ''' Name of the stored procedure. ExecProcedure in afRemoteSqlAccessLayer passes it as the
        ''' command text with CommandType.StoredProcedure.
        ''' </summary>
        Public Property ProcedureName As String
        ''' <summary>
        ''' Parameters are sent in the order they were added, and ToString lists them in the same
        ''' order. ExecProcedure puts the "@" in front of each name.
        ''' </summary>
        Public Property Parameters As New afProcedureParameterCollection
        ''' <summary>Seconds; 0 keeps the connection's default.</summary>
        Public Property Timeout As Integer
        ''' <summary>
        ''' SqlExecProcedure opens a transaction only when this is True. SqlExecProcedures runs
        ''' every call in one shared transaction whatever this flag says.
        ''' </summary>
        Public Property UseTransaction As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal pProcedureName As String)
            ProcedureName = pProcedureName
        End Sub

        Public Overrides Function ToString() As String
            ' Builds text for display only; it is never executed. For example, procedure P with a
            ' = 1 and b = Nothing gives "EXEC P @a='1', @b=NULL".
            Dim lText As New Text.StringBuilder("EXEC " & ProcedureName)
            Dim lSeparator = " "
            For Each lParameter As afProcedureParameter In Parameters
                lText.Append(lSeparator & "@" & lParameter.Name & "=" & If(lParameter.Value Is Nothing, "NULL", "'" & Convert.ToString(lParameter.Value) & "'"))
                ' The first parameter follows a single space and every later one follows ", ".
                lSeparator = ", "
            Next
            Return lText.ToString()
        End Function

    End Class

    <Serializable()>
    Public Class afProcedureParameter
        Public Property Name As String
        Public Property Value As Object
        ''' <summary>Nothing lets SqlClient infer the type from the value.</summary>
        Public Property SqlDbType As SqlDbType?
        ''' <summary>
        ''' ExecProcedure applies the size only when it is greater than 0, so 0 leaves SqlClient's
        ''' own size.
        ''' </summary>
        Public Property Size As Integer
    End Class

    <Serializable()>
    Public Class afProcedureParameterCollection
        Inherits List(Of afProcedureParameter)

        ''' <summary>
        ''' SqlDbType stays Nothing and Size stays 0, so SqlClient infers both from the value.
        ''' </summary>
        Public Overloads Sub Add(ByVal pName As String, ByVal pValue As Object)
            MyBase.Add(New afProcedureParameter With {.Name = pName, .Value = pValue})
        End Sub

        Public Overloads Sub Add(ByVal pName As String, ByVal pValue As Object, ByVal pType As SqlDbType)
            MyBase.Add(New afProcedureParameter With {.Name = pName, .Value = pValue, .SqlDbType = pType})
        End Sub

        Public Overloads Sub Add(ByVal pName As String, ByVal pValue As Object, ByVal pType As SqlDbType, ByVal pSize As Integer)
            MyBase.Add(New afProcedureParameter With {.Name = pName, .Value = pValue, .SqlDbType = pType, .Size = pSize})
        End Sub
    End Class

End Namespace
