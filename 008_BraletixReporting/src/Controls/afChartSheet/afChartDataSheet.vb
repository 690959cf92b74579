' Draws a table of chart values under a bar chart in a report, with one row per series and one
' column per X-axis step, aligned to the chart's plot area; it also provides a designer drop-down
' for picking a component of a given type. Assigning Chart hooks the chart's Draw event. Each draw
' stores the plot-area bounds and the measured Y-axis label width in DiagramBounds and
' YLabelWidth. At render time, CreateBrick returns a PanelBrick and PutStateToBrick fills it with
' header, value and optional color bricks placed from those stored values. The column layout
' follows the chart's last drawn geometry, so it matches the plot area only after the chart has
' been drawn.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraCharts
Imports DevExpress.Xtrareports.UI
Imports DevExpress.XtraPrinting

Namespace Controls.afChartSheet
    ''' <summary>Represents a visual report control, that displays chart data in simple table.</summary>
    ''' <remarks>This control works only with bar charts.
    ''' The number of bars in a chart will determine the number of series, and the number of points will determine 
    ''' the number of columns.
    ''' While table data is rendered only at Brick level, PanelBrick class is needed, to allow other brick collection insertion
    ''' </remarks>
    <ToolboxBitmap(GetType(afChartDataSheet))> _
    Public Class afChartDataSheet
        Inherits XRControl

        ''' <summary>
        ''' Row height in document units. AdjustBounds converts it to pixels and multiplies it by
        ''' the series count, so a chart with 3 series gets a control three rows tall.
        ''' </summary>
        Private Const INITIAL_ROW_HEIGHT As Integer = 60
        Private _chart As DevExpress.XtraReports.UI.XRChart
        Private _showSeriesColor As Boolean = False
        Private _cellVertAlign As VertAlignment = VertAlignment.Default
        Private _cellHorzAlign As HorzAlignment = HorzAlignment.Default
        Private _cellFont As Font = Nothing
        Private _showHeaderBorder As Boolean = True
        Private _headerFont As Font = Nothing
        Private _hdrHorzAlign As HorzAlignment = HorzAlignment.Default
        Private _hdrVertAlign As VertAlignment = VertAlignment.Default
        ''' <summary>
        ''' Plot area of the chart's default pane in document units, captured in CreateTabular. Its
        ''' X and Width decide where the value columns start and how wide they are.
        ''' </summary>
        Private _diagramBounds As RectangleF
        ''' <summary>
        ''' Y-axis label width measured at the last chart draw. PutStateToBrick compares it with a
        ''' fresh measurement to shift the columns.
        ''' </summary>
        Private _yAxisDistance As Integer

        <Editor(GetType(ComponentTypeEditor(Of XRChart)), GetType(System.Drawing.Design.UITypeEditor))> _
        <Category("ChartData")> _
        <Description("The chart to retrieve data from")> _
        Public Property Chart() As DevExpress.XtraReports.UI.XRChart
            Set(ByVal value As DevExpress.XtraReports.UI.XRChart)
                ' Unhook the previous chart first, so that its later draws no longer rewrite this
                ' control's stored bounds.
                If Not _chart Is Nothing Then
                    RemoveHandler _chart.Draw, AddressOf OnChartCustomDrawSeries
                End If
                _chart = value
                If Not _chart Is Nothing Then
                    AddHandler _chart.Draw, AddressOf OnChartCustomDrawSeries
                End If
                ' Refresh the stored geometry, then move and resize this control to sit directly
                ' under the new chart.
                CreateTabular()
                AdjustBounds()
            End Set
            Get
                Return _chart
            End Get
        End Property

        ''' <summary>
        ''' Read only in PutStateToBrick, so a change shows up on the next render.
        ''' </summary>
        <Category("ChartData")> _
        <DefaultValue(False)> _
        <Description("Shows or hides the color of the series")> _
        <DisplayName("Show Color")> _
        Public Property ShowSeriesColor() As Boolean
            Get
                Return _showSeriesColor
            End Get
            Set(ByVal value As Boolean)
                _showSeriesColor = value
            End Set
        End Property

        <Category("ChartData")> _
        <DefaultValue(0)> _
        <Description("The vertical alignment of cells")> _
        <DisplayName("Cell Vertical Alignment")> _
        Public Property CellVerticalAlignment() As VertAlignment
            Get
                Return _cellVertAlign
            End Get
            Set(ByVal value As VertAlignment)
                _cellVertAlign = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("The horizontal alignment of cells")> _
        <DisplayName("Cell Horizontal Alignment")> _
        <DefaultValue(0)> _
        Public Property CellHorizontalAlignment() As HorzAlignment
            Get
                Return _cellHorzAlign
            End Get
            Set(ByVal value As HorzAlignment)
                _cellHorzAlign = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("Sets the font used by cells")> _
        <DisplayName("Cell Font")> _
        Public Property CellFont() As Font
            Get
                Return _cellFont
            End Get
            Set(ByVal value As Font)
                _cellFont = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("Shows or hides border around header column")> _
        <DisplayName("Show Header Border")> _
        <DefaultValue(True)> _
        Public Property ShowHeaderBorder() As Boolean
            Get
                Return _showHeaderBorder
            End Get
            Set(ByVal value As Boolean)
                _showHeaderBorder = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("The font used by header cells")> _
        <DisplayName("Header Font")> _
        Public Property HeaderFont() As Font
            Get
                Return _headerFont
            End Get
            Set(ByVal value As Font)
                _headerFont = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("The horizontal alignment of header cells")> _
        <DisplayName("Header Horizontal Alignment")> _
        <DefaultValue(0)> _
        Public Property HeaderHorizontalAlignment() As HorzAlignment
            Get
                Return _hdrHorzAlign
            End Get
            Set(ByVal value As HorzAlignment)
                _hdrHorzAlign = value
            End Set
        End Property

        <Category("ChartData")> _
        <Description("The vertical alignment of header cells")> _
        <DisplayName("Header Vertical Alignment")> _
        <DefaultValue(0)> _
        Public Property HeaderVerticalAlignment() As VertAlignment
            Get
                Return _hdrVertAlign
            End Get
            Set(ByVal value As VertAlignment)
                _hdrVertAlign = value
            End Set
        End Property

        <Browsable(False)> _
        Public Property DiagramBounds() As RectangleF
            Get
                Return _diagramBounds
            End Get
            Set(ByVal value As RectangleF)
                _diagramBounds = value
            End Set
        End Property

        <Browsable(False)> _
        Public Property YLabelWidth() As Integer
            Get
                Return _yAxisDistance
            End Get
            Set(ByVal value As Integer)
                _yAxisDistance = value
            End Set
        End Property

        ''' <summary>
        ''' Runs on every chart Draw, so DiagramBounds and YLabelWidth follow the chart's latest
        ''' layout.
        ''' </summary>
        Private Sub OnChartCustomDrawSeries(ByVal sender As Object, ByVal e As System.EventArgs)
            CreateTabular()
        End Sub

        Private Sub CreateTabular()
            If Chart Is Nothing Then
                Return
            End If
            Dim bounds As RectangleF = GetChartDiagramBounds(Chart)
            ' Empty bounds mean the pane has no mapping yet. Skipping that case keeps the last
            ' good geometry instead of overwriting it with zeros.
            If Not bounds.Equals(System.Drawing.RectangleF.Empty) Then
                DiagramBounds = bounds
                YLabelWidth = GetYAxisLabelSize()
            End If
        End Sub

        ''' <summary>
        ''' Measures the text of the Y axis maximum value, formatted with the axis numeric options
        ''' and the label font, on a screen Graphics. The width is then scaled to report units. The
        ''' chart's diagram must be an XYDiagram, or the cast below throws.
        ''' </summary>
        Private Function GetYAxisLabelSize() As Integer
            If Chart Is Nothing Then
                Return 0
            End If
            ' Desktop Graphics used only for text measurement. It is disposed before returning.
            Dim g As Graphics = System.Drawing.Graphics.FromHwnd(System.IntPtr.Zero)
            ' Stays 0 when Report is not an XtraReport, which makes the measured size 0.
            Dim factor As Single = 0F
            If Not Report Is Nothing AndAlso TypeOf Report Is XtraReport Then
                ' Measuring in inches then multiplying by 100 gives hundredths of an inch;
                ' millimetres times 10 gives tenths of a millimetre. For example, a label 0.35 in
                ' wide in a HundredthsOfAnInch report yields 35.
                If CType(Report, XtraReport).ReportUnit = ReportUnit.HundredthsOfAnInch Then
                    g.PageUnit = System.Drawing.GraphicsUnit.Inch
                    factor = 100.0F
                Else
                    g.PageUnit = System.Drawing.GraphicsUnit.Millimeter
                    factor = 10.0F
                End If
            End If
            Dim xydiag As DevExpress.XtraCharts.XYDiagram = CType(Chart.Diagram, DevExpress.XtraCharts.XYDiagram)
            Debug.Print("Current culture: {0}", System.Globalization.CultureInfo.CurrentCulture.ToString())
            Dim valueString As String = DevExpress.Charts.Native.NumericOptionsHelper.GetValueText( _
                    xydiag.AxisY.Range.MaxValueInternal, _
                    xydiag.AxisY.NumericOptions)
            Dim sizef As System.Drawing.SizeF = g.MeasureString(valueString, xydiag.AxisY.Label.Font)
            Dim size As Integer = Convert.ToInt32(sizef.Width * factor)
            g.Dispose()
            Return size
        End Function

        Private Sub AdjustBounds()
            If Chart Is Nothing Then
                Return
            End If
            ' The width reaches the chart's right edge because the control starts at left 0. The
            ' header column then fills the space to the left of the plot.
            Dim width As Single = Chart.Location.X + Chart.Width
            Dim height As Single = GraphicsUnitConverter.DocToPixel(INITIAL_ROW_HEIGHT) * Chart.Series.Count
            Dim left As Single = 0
            Dim top As Single = Chart.Location.Y + Chart.Height
            ' Placed at the band's left edge, directly below the chart's bottom edge.
            Me.Location = New Point(left, top)
            Me.Size = New Size(width, height)
        End Sub

        Private Function GetChartDiagramBounds(ByVal chart As XRChart) As RectangleF
            ' Reads the non-public lastMappingBounds field of the chart's default pane by
            ' reflection, as a pixel Rectangle.
            Dim reflData As System.Reflection.FieldInfo = GetType(DevExpress.XtraCharts.XYDiagramPaneBase).GetField("lastMappingBounds", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.GetField)
            Dim xydiag As DevExpress.XtraCharts.XYDiagram = CType(chart.Diagram, DevExpress.XtraCharts.XYDiagram)
            Dim bounds As Rectangle = CType(reflData.GetValue(xydiag.DefaultPane), Rectangle)
            Dim realBounds As New RectangleF(bounds.Left, bounds.Top, bounds.Width, bounds.Height)
            ' An unmapped pane reports Rectangle.Empty. That value is passed on as
            ' RectangleF.Empty, which CreateTabular treats as no layout yet.
            If bounds = System.Drawing.Rectangle.Empty Then
                Return RectangleF.Empty
            End If
            ' Converts the pixel rectangle into document units, the units used for brick
            ' placement.
            Return DevExpress.XtraPrinting.GraphicsUnitConverter.PixelToDoc(realBounds)
        End Function

        Protected Overrides Function CreateBrick(ByVal childrenBricks() As DevExpress.XtraPrinting.VisualBrick) As DevExpress.XtraPrinting.VisualBrick
            ' A PanelBrick can hold child bricks; PutStateToBrick adds every table cell into this
            ' one.
            Return New PanelBrick(Me)
        End Function

        Protected Overrides Sub PutStateToBrick(ByVal brick As DevExpress.XtraPrinting.VisualBrick, ByVal ps As DevExpress.XtraPrinting.PrintingSystem)
            MyBase.PutStateToBrick(brick, ps)
            Dim newbrick As PanelBrick = CType(brick, PanelBrick)

            If Chart Is Nothing Then
                Return
            End If

            ' Difference between the label width now and at the last chart draw, converted to
            ' document units. If labels are now 40 wide against a stored 35, the columns move
            ' right by 5 pixels' worth and shrink to match.
            Dim margen As Single = GraphicsUnitConverter.PixelToDoc(CSng(GetYAxisLabelSize() - YLabelWidth))
            Debug.Print("Distance: {0}", margen)

            ' Left edge of the first value column: the chart's left position plus the plot-area
            ' offset plus the label-width difference. It also serves as the header column's width.
            Dim yEnCharts As Single = GraphicsUnitConverter.PixelToDoc(CSng(Chart.Location.X)) + DiagramBounds.X + margen
            Dim y As Single = 0.0F
            Dim x As Single = 0.0F
            ' The column count is the X axis maximum rounded up; a maximum of 4.5 gives 5 columns.
            Dim totalNumberOfColumns As Single = CSng(Math.Ceiling(CType(Chart.Diagram, XYDiagram).AxisX.Range.MaxValueInternal))
            ' The plot width minus the shift, split evenly; 500 wide with no shift and 5 columns
            ' gives cells 100 wide.
            Dim cellWidth As Single = (DiagramBounds.Width - margen) / totalNumberOfColumns
            ' The brick's height is split evenly among the series, one row each.
            Dim cellHeight As Single = newbrick.Rect.Height / Chart.Series.Count

            'Pinto los nombres
            For i As Integer = 0 To Chart.Series.Count - 1
                ' Each row starts again at the first value column.
                x = yEnCharts
                ' This TextBrick will be used to display the current cell’s text.
                Dim textBrick As New TextBrick()
                If Not HeaderFont Is Nothing Then
                    textBrick.Font = HeaderFont
                Else
                    textBrick.Font = Me.Font
                End If
                ' The header cell spans from the control's left edge up to the first value column.
                textBrick.Rect = New RectangleF(0, y, yEnCharts, cellHeight)
                If ShowHeaderBorder Then
                    textBrick.Sides = BorderSide.All
                Else
                    textBrick.Sides = BorderSide.None
                End If
                textBrick.Text = Chart.Series(i).Name
                textBrick.VertAlignment = HeaderVerticalAlignment
                textBrick.HorzAlignment = HeaderHorizontalAlignment
                newbrick.Bricks.Add(textBrick)
                ' Column j shows the series' j-th point by position, not by argument value.
                For j As Integer = 0 To CInt(totalNumberOfColumns - 1)
                    ' This TextBrick will be used to display the current cell’s text.
                    Dim cellTextBrick As New TextBrick()
                    If Not CellFont Is Nothing Then
                        cellTextBrick.Font = CellFont
                    Else
                        cellTextBrick.Font = Me.Font
                    End If
                    cellTextBrick.Rect = New RectangleF(x, y, cellWidth, cellHeight)
                    cellTextBrick.Sides = BorderSide.All
                    cellTextBrick.BorderStyle = BrickBorderStyle.Inset
                    ' Nothing for a missing point leaves this cell's text unset.
                    Dim val As Nullable(Of Double) = GetCellValue(Chart.Series(i), j)
                    If val.HasValue Then
                        cellTextBrick.Text = DevExpress.Charts.Native.NumericOptionsHelper.GetValueText(val, Chart.Series(i).PointOptions.ValueNumericOptions)
                    End If
                    cellTextBrick.HorzAlignment = Me.CellHorizontalAlignment
                    cellTextBrick.VertAlignment = Me.CellVerticalAlignment
                    newbrick.Bricks.Add(cellTextBrick)
                    ' Advancing x first places the color swatch at the left edge of the next
                    ' column, one quarter of a cell wide.
                    x += cellWidth
                    If Me.ShowSeriesColor Then
                        Dim colorBrick As New VisualBrick()
                        colorBrick.Sides = BorderSide.All
                        colorBrick.Rect = New RectangleF(x, y, cellWidth / 4.0F, cellHeight)
                        Dim color As Drawing.Color = Chart.Series(i).View.Color
                        ' A series with no explicit view color gets its color from the chart
                        ' palette, indexed by series position modulo palette size; series 7 in a
                        ' 6-color palette uses entry 1.
                        If color = Drawing.Color.Empty Then
                            Dim palette As Palette = Chart.PaletteRepository(Chart.PaletteName)
                            color = palette(i Mod palette.Count).Color
                        End If
                        colorBrick.BackColor = color
                        newbrick.Bricks.Add(colorBrick)
                    End If
                Next
                ' Move down one row for the next series.
                y += cellHeight
            Next
        End Sub

        ''' <summary>
        ''' Returns the value of the point at columnIndex. Multi-value points give their last value
        ''' minus their first, so a range bar from 10 to 25 shows 15; single-value points give their
        ''' only value.
        ''' </summary>
        Private Function GetCellValue(ByVal serie As DevExpress.XtraCharts.Series, ByVal columnIndex As Integer) As Nullable(Of Double)
            If columnIndex < serie.Points.Count Then
                ' A column past the last point returns Nothing, which leaves its cell blank.
                Dim chartPoint As DevExpress.XtraCharts.SeriesPoint = serie.Points(columnIndex)
                If chartPoint.Values.Length > 1 Then
                    Return chartPoint.Values(chartPoint.Values.Length - 1) - chartPoint.Values(0)
                Else
                    Return chartPoint.Values(0)
                End If
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Property-grid drop-down that lists every component in the designer container of type T, plus
    ''' a "(None)" entry; the chosen item becomes the property value.
    ''' </summary>
    Public Class ComponentTypeEditor(Of T)
        Inherits System.Drawing.Design.UITypeEditor

        Private Class ComponentsListBox
            Inherits ListBox

            ''' <summary>
            ''' "(None)" is always the first item, followed by the components. The property's
            ''' current component is preselected.
            ''' </summary>
            Public Sub New(ByVal components As Object(), ByVal selectedComponent As Object)
                MyBase.New()

                MyBase.Items.Add("(None)")
                MyBase.Items.AddRange(components)

                MyBase.SelectedItems.Add(selectedComponent)
                MyBase.SelectionMode = Windows.Forms.SelectionMode.One

            End Sub

        End Class

        Private gEditorService As System.Windows.Forms.Design.IWindowsFormsEditorService = Nothing

        Public Overrides Function GetEditStyle( _
                ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' DropDown style makes the property grid show an arrow button and call EditValue when
            ' it is clicked.
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue( _
                ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal provider As System.IServiceProvider, _
                ByVal value As Object) As Object
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = Nothing

            ' Without a context, instance or provider, nothing is shown and the incoming value is
            ' returned unchanged.
            If (Not context Is Nothing) AndAlso _
                    (Not context.Instance Is Nothing) AndAlso (Not provider Is Nothing) Then

                ' Retrieve an instance of the IWindowsFormsEditorService class
                editorService = CType(provider.GetService _
                        (GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
                        System.Windows.Forms.Design.IWindowsFormsEditorService)
                If Not editorService Is Nothing Then

                    ' Create a list of available components
                    Dim componentsList As New List(Of System.ComponentModel.Component)
                    ' Only components assignable to T are offered, so the Chart property lists
                    ' only XRChart instances.
                    For Each comp As System.ComponentModel.IComponent In context.Container.Components
                        If TypeOf comp Is T Then
                            componentsList.Add(CType(comp, System.ComponentModel.Component))
                        End If
                    Next

                    ' Get the currently selected component
                    Dim selectedComponent As System.ComponentModel.Component = CType(context.Instance.GetType().InvokeMember( _
                            context.PropertyDescriptor.Name, _
                            System.Reflection.BindingFlags.GetProperty Or Reflection.BindingFlags.Instance Or _
                            System.Reflection.BindingFlags.Public, Nothing, context.Instance, Nothing), _
                            System.ComponentModel.Component)

                    ' Create an instance of the ComponentsListBox type
                    Dim comps As New ComponentsListBox(componentsList.ToArray, selectedComponent)

                    ' Add an event handler to the ListBox.Click event of the associated ComponentsListBox instance
                    AddHandler comps.Click, AddressOf editorService.CloseDropDown

                    ' Display the drop-down box 
                    editorService.DropDownControl(comps)

                    ' After the user selects an item from the drop-down component list, return it as the value
                    If Not comps.SelectedItems Is Nothing AndAlso comps.SelectedItems.Count > 0 Then
                        value = comps.SelectedItems.Item(0)
                        ' Choosing the "(None)" entry clears the property.
                        If value.ToString = "(None)" Then
                            value = Nothing
                        End If
                    Else
                        ' With nothing selected, the property is also cleared.
                        value = Nothing
                    End If
                End If
            End If

            ' When no editor service was available, this is the original value.
            Return value
        End Function

    End Class
End Namespace
