' Holds the data behind a report and its sub reports. afReportDataObject keeps a connection
' string, a list of record sources and a DataSet. RefreshDataSource refills that DataSet either
' with one table per record source, linked by relations built from the parent link fields, or with
' the result of a single procedure call. afSubReportCollection finds sub reports by ReportID, and
' each afSubReport is a DevExpress report that carries its own data object.
Option Strict Off

Imports DevExpress.XtraReports.UI
Imports System.Xml.Serialization
Imports Braletix.Common
Imports Braletix.Common.Data
Imports System.Data.SqlClient
Imports System.Web
Imports Braletix.Common.Logic

#Region " afReportDataObject "

<Serializable()> _
Public Class afReportDataObject
    Inherits System.Object

    Private gConnectionString As String
    Public Property ConnectionString() As String
        Get
            ' Read from the user session on first use and kept afterwards, so later session
            ' changes are not seen unless the property is set to Nothing again.
            If gConnectionString Is Nothing Then
                gConnectionString = UserSession.ConnectionString
            End If
            Return gConnectionString
        End Get
        Set(ByVal Value As String)
            gConnectionString = Value
        End Set
    End Property

    Private gReportRecordSources As afReportRecordSourceCollection
    Public Property ReportRecordSources() As afReportRecordSourceCollection
        Get
            If gReportRecordSources Is Nothing Then
                gReportRecordSources = New afReportRecordSourceCollection
            End If
            Return gReportRecordSources
        End Get
        Set(ByVal Value As afReportRecordSourceCollection)
            gReportRecordSources = Value
        End Set
    End Property

    Private gDataSource As DataSet
    Public Property DataSource() As DataSet
        Get
            If gDataSource Is Nothing Then
                gDataSource = New DataSet
            End If
            Return gDataSource
        End Get
        Set(ByVal Value As DataSet)
            gDataSource = Value
        End Set
    End Property

    Private gProcedureCall As afProcedureCall
    Public Property ProcedureCall() As afProcedureCall
        Get
            Return gProcedureCall
        End Get
        Set(ByVal Value As afProcedureCall)
            gProcedureCall = Value
        End Set
    End Property

    Public Sub New()
        gReportRecordSources = New afReportRecordSourceCollection
    End Sub

    Public Sub RefreshDataSource()
        RefreshDataSource(False)
    End Sub

    Public Sub RefreshDataSource(ByVal pGetSchemaOnly As Boolean)

        ' All tables, relations and constraints from the previous load are dropped first, so
        ' repeated calls rebuild the DataSet instead of adding to it.
        For Each dt As DataTable In DataSource.Tables
            dt.Constraints.Clear()
        Next

        DataSource.Relations.Clear()
        DataSource.Tables.Clear()

        If (ProcedureCall Is Nothing) Then

            For Each lrrs As afReportRecordSource In ReportRecordSources
                ' The schema-only request fails only when there is at least one record source;
                ' with none, the DataSet is left empty. The procedure branch ignores the flag.
                If pGetSchemaOnly Then
                    Throw New Exception("GetSchema not implemented")
                End If
                Dim t As DataTable = afSqlAccessLayer.SqlGetReportData(ReportRecordSources, lrrs.ID, ConnectionString)
                ' AddRelations finds tables by record source ID, so each table must take that
                ' name. Two sources with the same ID make Tables.Add throw.
                t.TableName = lrrs.ID
                DataSource.Tables.Add(t)
            Next
            AddRelations()

        Else

            ' Replaces the DataSet object itself and renames only its first table, after the first
            ' record source, so at least one record source must exist.
            DataSource = afSqlAccessLayer.SqlExecProcedure(ProcedureCall, ConnectionString)
            DataSource.Tables(0).TableName = ReportRecordSources(0).ID

        End If

    End Sub

    Private Sub AddRelations()
        Dim lChildColumns As List(Of DataColumn)
        Dim lParentColumns As List(Of DataColumn)
        Dim lRelationName As String
        For Each lrrs As afReportRecordSource In ReportRecordSources
            ' Link fields are paired by position. For example, a source with ID Orders and parent
            ' Customers, whose one link field pairs child CustomerID with parent ID, gives
            ' Relation_Orders from Customers.ID to Orders.CustomerID.
            If Not String.IsNullOrEmpty(lrrs.ParentReportRecordSource) Then
                lChildColumns = New List(Of DataColumn)
                lParentColumns = New List(Of DataColumn)
                For Each llf As afReportRecordSourceLinkField In lrrs.ParentReportLinkFields
                    lChildColumns.Add(DataSource.Tables(lrrs.ID).Columns(llf.ChildField))
                    lParentColumns.Add(DataSource.Tables(lrrs.ParentReportRecordSource).Columns(llf.ParentField))
                Next
                lRelationName = "Relation_" & lrrs.ID
                Try
                    ' The relation runs from ParentReportRecordSource to lrrs. A relation that
                    ' cannot be built is dropped, and loading goes on without it.
                    DataSource.Relations.Add(lRelationName, lParentColumns.ToArray, lChildColumns.ToArray)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    Function GetNewID() As Integer

    End Function

End Class
#End Region

#Region " afSubReportCollection "
Public Class afSubReportCollection
    Inherits System.Collections.Generic.List(Of afSubReport)

    ''' <summary>
    ''' Returns the first sub report whose ReportID equals the argument, or Nothing if none matches.
    ''' The return type is undeclared, so callers receive Object.
    ''' </summary>
    Function Find(ByVal ReportID As String)

        For Each i As afSubReport In Me
            If i.ReportID = ReportID Then
                Return i
            End If
        Next
        Return Nothing

    End Function

End Class
#End Region

#Region " afSubReport "

Public Class afSubReport
    Inherits DevExpress.XtraReports.UI.XtraReport

    Private gReportDataObject As afReportDataObject
    Public Property ReportDataObject() As afReportDataObject
        Get
            Return gReportDataObject
        End Get
        Set(ByVal Value As afReportDataObject)
            gReportDataObject = Value
        End Set
    End Property

    Private gReportID As String
    Public Property ReportID() As String
        Get
            Return gReportID
        End Get
        Set(ByVal Value As String)
            gReportID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each sub report gets its own new data object, so sub reports share a DataSet only when one
    ''' is assigned to them.
    ''' </summary>
    Public Sub New(ByVal ReportID As String)
        MyBase.New()
        gReportDataObject = New afReportDataObject
        Me.ReportID = ReportID
    End Sub
End Class

#End Region
