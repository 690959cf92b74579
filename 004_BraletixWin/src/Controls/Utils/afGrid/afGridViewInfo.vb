' Registers a custom DevExpress grid view. The registrator is the factory that builds the
' afGridView, its afGridHandler, its afGridPainter and an afGridViewInfo under the view name
' "afGridView". The view info lowers the base minimum row height by one pixel. Every row-height
' calculation then uses that lowered minimum in place of whatever minimum the caller passed, so
' rows can be one pixel shorter than the stock grid allows.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid.Handler

Imports System.ComponentModel
Imports DevExpress.Utils


Namespace Controls.Utils.afGrid
#Region "afGridView"
''' <summary>
''' Layout info for the custom view; only the minimum row height differs from the base GridViewInfo.
''' </summary>
<DebuggerStepThrough()> Public Class afGridViewInfo
  Inherits GridViewInfo

  Public Sub New(ByVal gridView As DevExpress.XtraGrid.Views.Grid.GridView)
    MyBase.New(gridView)
  End Sub

  ''' <summary>
  ''' The caller's min argument is dropped and MinRowHeight is passed instead. For example, if the
  ''' base minimum is 20, every row is measured against 19, even when a caller asks for 25.
  ''' </summary>
  Public Overrides Function CalcRowHeight(ByVal graphics As System.Drawing.Graphics, ByVal rowHandle As Integer, ByVal min As Integer, ByVal level As Integer, ByVal useCache As Boolean, ByVal columns As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridColumnsInfo) As Integer
    Return MyBase.CalcRowHeight(graphics, rowHandle, Me.MinRowHeight, level, useCache, columns)
  End Function

  Public Overrides ReadOnly Property MinRowHeight() As Integer
    Get
      ' Taking one pixel off here also changes the value the override above passes into the base
      ' calculation.
      Return MyBase.MinRowHeight - 1
    End Get
  End Property

End Class
#End Region

Public Class afGridViewInfoRegistrator
  Inherits DevExpress.XtraGrid.Registrator.GridInfoRegistrator

  ' Methods
  Public Overrides Function CreateHandler(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler
    ' CType raises an exception for a view that is not a GridView.
    Return New afGridHandler(CType(view, DevExpress.XtraGrid.Views.Grid.GridView))
  End Function

  Public Overrides Function CreatePainter(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.BaseViewPainter
    ' TryCast gives the painter Nothing when the view is not an afGridView.
    Return New afGridPainter(TryCast(view, afGridView))
  End Function

  Public Overrides Function CreateView(ByVal grid As DevExpress.XtraGrid.GridControl) As DevExpress.XtraGrid.Views.Base.BaseView
    Return New afGridView(grid)
  End Function

  Public Overrides Function CreateViewInfo(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo
    Return New afGridViewInfo(CType(view, DevExpress.XtraGrid.Views.Grid.GridView))
  End Function


  ' Properties
  Public Overrides ReadOnly Property ViewName() As String
    Get
      Return "afGridView"
    End Get
  End Property
End Class
End Namespace
