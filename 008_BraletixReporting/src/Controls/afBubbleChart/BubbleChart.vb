' Draws a grid chart onto an in-memory bitmap. A Chart holds Rows, each Row holds Columns that act
' as cells, and each Column holds Bubbles that are drawn as gradient-filled ellipses with a label.
' Callers build this tree through the typed CollectionBase lists, then call Chart.DrawChart, which
' walks the rows top to bottom and the columns left to right, filling and outlining each cell and
' then placing its bubbles. Chart.Save then writes the bitmap to a stream. A row height or column
' width of 0 means an equal share of the chart size, and DrawChart writes the computed chart
' coordinates back into each Bubble's X and Y.
Namespace Controls.afBubbleChart

#Region " Bubble "

    ''' <summary>
    ''' One ellipse drawn inside a cell. Width and Height default to 30, and the label defaults to
    ''' 6-point Verdana in black. X and Y start at 0, which DrawChart reads as a request for
    ''' automatic placement; both must be nonzero to be used as an offset from the cell's top-left
    ''' corner.
    ''' </summary>
    Public Class Bubble

        Private gText As String
        Private gFont As Font = New Font("verdana", 6)
        ''' <summary>
        ''' Brushes.Black is a shared system brush, so it must not be disposed through this
        ''' property.
        ''' </summary>
        Private gFontBrush As Brush = Brushes.Black
        Private gBorderColor As Color
        Private gColor1 As Color
        Private gColor2 As Color

        Private gWidth As Integer = 30
        Private gHeight As Integer = 30
        Private gX As Integer
        Private gY As Integer

        Private gID As String

        Public Property BorderColor() As Color
            Get
                Return gBorderColor
            End Get
            Set(ByVal Value As Color)
                gBorderColor = Value
            End Set
        End Property

        Public Property Color1() As Color
            Get
                Return gColor1
            End Get
            Set(ByVal Value As Color)
                gColor1 = Value
            End Set
        End Property

        Public Property Color2() As Color
            Get
                Return gColor2
            End Get
            Set(ByVal Value As Color)
                gColor2 = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return gText
            End Get
            Set(ByVal Value As String)
                gText = Value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return gFont
            End Get
            Set(ByVal Value As Font)
                gFont = Value
            End Set
        End Property

        Public Property FontBrush() As Brush
            Get
                Return gFontBrush
            End Get
            Set(ByVal Value As Brush)
                gFontBrush = Value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return gWidth
            End Get
            Set(ByVal Value As Integer)
                gWidth = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return gHeight
            End Get
            Set(ByVal Value As Integer)
                gHeight = Value
            End Set
        End Property

        Public Property X() As Integer
            Get
                Return gX
            End Get
            Set(ByVal Value As Integer)
                gX = Value
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return gY
            End Get
            Set(ByVal Value As Integer)
                gY = Value
            End Set
        End Property

        Public Property ID() As String
            Get
                Return gID
            End Get
            Set(ByVal Value As String)
                gID = Value
            End Set
        End Property

        ''' <summary>
        ''' Every other overload chains into this one. Width, height, font and brush keep their
        ''' field defaults, and X and Y stay 0, so the bubble is auto-placed.
        ''' </summary>
        Public Sub New(ByVal ID As String, ByVal pColor1 As Color, ByVal pColor2 As Color, ByVal pBorderColor As Color, ByVal pText As String)
            Me.ID = ID
            Color1 = pColor1
            Color2 = pColor2
            gBorderColor = pBorderColor
            Text = pText
        End Sub

        Public Sub New(ByVal ID As String, ByVal pColor1 As Color, ByVal pColor2 As Color, ByVal pBorderColor As Color, ByVal pFont As Font, ByVal pFontBrush As Brush, ByVal pText As String)
            Me.New(ID, pColor1, pColor2, pBorderColor, pText)
            Font = pFont
            FontBrush = pFontBrush
        End Sub

        Public Sub New(ByVal ID As String, ByVal pColor1 As Color, ByVal pColor2 As Color, ByVal pBorderColor As Color, ByVal pFont As Font, ByVal pFontBrush As Brush, ByVal pText As String, ByVal pWidth As Integer, ByVal pHeight As Integer)
            Me.New(ID, pColor1, pColor2, pBorderColor, pFont, pFontBrush, pText)
            Width = pWidth
            Height = pHeight
        End Sub

        Public Sub New(ByVal ID As String, ByVal pColor1 As Color, ByVal pColor2 As Color, ByVal pBorderColor As Color, ByVal pText As String, ByVal pWidth As Integer, ByVal pHeight As Integer)
            Me.New(ID, pColor1, pColor2, pBorderColor, pText)
            Width = pWidth
            Height = pHeight
        End Sub

        ''' <summary>
        ''' Only this overload sets a position. Pass both pX and pY nonzero, because DrawChart
        ''' auto-places a bubble when either one is 0.
        ''' </summary>
        Public Sub New(ByVal ID As String, ByVal pColor1 As Color, ByVal pColor2 As Color, ByVal pBorderColor As Color, ByVal pFont As Font, ByVal pFontBrush As Brush, ByVal pText As String, ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pX As Integer, ByVal pY As Integer)
            Me.New(ID, pColor1, pColor2, pBorderColor, pFont, pFontBrush, pText, pWidth, pHeight)
            X = pX
            Y = pY
        End Sub

    End Class

    ''' <summary>
    ''' Typed list of Bubble built on CollectionBase's untyped List. DrawChart draws the bubbles in
    ''' list order, and that order also decides each auto-placed bubble's slot.
    ''' </summary>
    Public Class Bubbles
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal pBubble As Bubble)
            List.Add(pBubble)
        End Sub

        Default Public ReadOnly Property Item(ByVal pIndex As Integer) As Bubble
            Get
                Return CType(List.Item(pIndex), Bubble)
            End Get
        End Property

        ''' <summary>
        ''' Removes the items one at a time from the last index down, so no remaining item shifts
        ''' during removal. Each removal goes through the list's per-item remove path rather than a
        ''' bulk clear.
        ''' </summary>
        Public Overloads Sub Clear()
            For i As Integer = List.Count - 1 To 0 Step -1
                List.RemoveAt(i)
            Next
        End Sub

    End Class

#End Region

#Region " Column "

    ''' <summary>
    ''' One cell of a row. With the default Width of 0, DrawChart gives the cell the chart width
    ''' divided by the row's column count. BackgroundBrush has no default, and DrawChart fills the
    ''' cell with it, so it must be set before drawing. The cell text is drawn at the cell's
    ''' top-left corner in 8-point Verdana.
    ''' </summary>
    Public Class Column

        Private gWidth As Integer
        Private gBorderColor As Color
        Private gBackgroundBrush As Brush
        Private gText As String
        Private gFont As Font = New Font("verdana", 8)
        Private gFontBrush As Brush = Brushes.Black
        ''' <summary>
        ''' Created together with the column, so Bubbles is Nothing only if a caller assigns
        ''' Nothing.
        ''' </summary>
        Private gBubbles As Bubbles = New Bubbles()

        Public Property Width() As Integer
            Get
                Return gWidth
            End Get
            Set(ByVal Value As Integer)
                gWidth = Value
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return gBorderColor
            End Get
            Set(ByVal Value As Color)
                gBorderColor = Value
            End Set
        End Property

        Public Property BackgroundBrush() As Brush
            Get
                Return gBackgroundBrush
            End Get
            Set(ByVal Value As Brush)
                gBackgroundBrush = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return gText
            End Get
            Set(ByVal Value As String)
                gText = Value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return gFont
            End Get
            Set(ByVal Value As Font)
                gFont = Value
            End Set
        End Property

        Public Property FontBrush() As Brush
            Get
                Return gFontBrush
            End Get
            Set(ByVal Value As Brush)
                gFontBrush = Value
            End Set
        End Property

        Public Property Bubbles() As Bubbles
            Get
                Return gBubbles
            End Get
            Set(ByVal Value As Bubbles)
                gBubbles = Value
            End Set
        End Property

        ''' <summary>
        ''' Leaves BackgroundBrush as Nothing, so it must be set before DrawChart runs.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal pBorderColor As Color, ByVal pBackgroundBrush As Brush)
            BorderColor = pBorderColor
            BackgroundBrush = pBackgroundBrush
        End Sub

        Public Sub New(ByVal pBorderColor As Color, ByVal pBackgroundBrush As Brush, ByVal pText As String, ByVal pFontBrush As Brush)
            Me.New(pBorderColor, pBackgroundBrush)
            Text = pText
            FontBrush = pFontBrush
        End Sub

        Public Sub New(ByVal pBorderColor As Color, ByVal pBackgroundBrush As Brush, ByVal pWidth As Integer)
            Me.New(pBorderColor, pBackgroundBrush)
            Width = pWidth
        End Sub

        Public Sub New(ByVal pBorderColor As Color, ByVal pBackgroundBrush As Brush, ByVal pText As String, ByVal pFontBrush As Brush, ByVal pWidth As Integer)
            Me.New(pBorderColor, pBackgroundBrush, pText, pFontBrush)
            Width = pWidth
        End Sub

    End Class

    Public Class Columns
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal pColumn As Column)
            List.Add(pColumn)
        End Sub

        Default Public ReadOnly Property Item(ByVal pIndex As Integer) As Column
            Get
                Return CType(List.Item(pIndex), Column)
            End Get
        End Property

        ''' <summary>
        ''' Uses the same back-to-front removal as Bubbles.Clear.
        ''' </summary>
        Public Overloads Sub Clear()
            For i As Integer = List.Count - 1 To 0 Step -1
                List.RemoveAt(i)
            Next
        End Sub

    End Class

#End Region

#Region " Row "

    ''' <summary>
    ''' A horizontal band of cells. With the default Height of 0, DrawChart gives the row the chart
    ''' height divided by the number of rows.
    ''' </summary>
    Public Class Row

        Private gHeight As Integer
        Private gColumns As Columns

        Public Property Height() As Integer
            Get
                Return gHeight
            End Get
            Set(ByVal Value As Integer)
                gHeight = Value
            End Set
        End Property

        Public Property Columns() As Columns
            Get
                Return gColumns
            End Get
            Set(ByVal Value As Columns)
                gColumns = Value
            End Set
        End Property

        ''' <summary>
        ''' Creates the Columns list so that a new row can take cells straight away.
        ''' </summary>
        Public Sub New()
            gColumns = New Columns()
        End Sub

        Public Sub New(ByVal pHeight As Integer)
            Me.New()
            Height = pHeight
        End Sub

    End Class

    Public Class Rows
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal pRow As Row)
            List.Add(pRow)
        End Sub

        Default Public ReadOnly Property Item(ByVal pIndex As Integer) As Row
            Get
                Return CType(List.Item(pIndex), Row)
            End Get
        End Property

        Public Overloads Sub Clear()
            ' Uses the same back-to-front removal as Bubbles.Clear.
            For i As Integer = List.Count - 1 To 0 Step -1
                List.RemoveAt(i)
            Next
        End Sub

    End Class

#End Region

#Region " Chart "

    ''' <summary>
    ''' Owns the bitmap and the Graphics that draws on it; both are made once, in the constructor,
    ''' from the width and height passed there. Changing Width or Height later does not resize the
    ''' bitmap. DrawChart then fills and divides using the new values but still draws onto the
    ''' original bitmap.
    ''' </summary>
    Public Class Chart

        Private gHeight As Integer
        Private gWidth As Integer
        Private gBackgroundColor As Brush = Brushes.White
        Private gSmoothingMode As Drawing2D.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Private gFont As Font = New Font("verdana", 8)
        Private gFontBrush As Brush = Brushes.Black

        Private gRows As Rows
        Private gBitMap As Bitmap
        Private gGraphics As Graphics

        Private Property BitMap() As Bitmap
            Get
                Return gBitMap
            End Get
            Set(ByVal Value As Bitmap)
                gBitMap = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return gHeight
            End Get
            Set(ByVal Value As Integer)
                gHeight = Value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return gWidth
            End Get
            Set(ByVal Value As Integer)
                gWidth = Value
            End Set
        End Property

        Public Property Rows() As Rows
            Get
                Return gRows
            End Get
            Set(ByVal Value As Rows)
                gRows = Value
            End Set
        End Property

        Public Property BackgroundColor() As Brush
            Get
                Return gBackgroundColor
            End Get
            Set(ByVal Value As Brush)
                gBackgroundColor = Value
            End Set
        End Property

        Public Property SmoothingMode() As Drawing2D.SmoothingMode
            Get
                Return gSmoothingMode
            End Get
            Set(ByVal Value As Drawing2D.SmoothingMode)
                gSmoothingMode = Value
            End Set
        End Property
        Public Property Font() As Font
            Get
                Return gFont
            End Get
            Set(ByVal Value As Font)
                gFont = Value
            End Set
        End Property

        Public Property FontBrush() As Brush
            Get
                Return gFontBrush
            End Get
            Set(ByVal Value As Brush)
                gFontBrush = Value
            End Set
        End Property
        ''' <summary>
        ''' Public so that callers can draw extra content on the bitmap before Save. If another
        ''' Graphics is assigned, DrawChart's output goes there, while Save still writes the bitmap
        ''' made in the constructor.
        ''' </summary>
        Public Property Graphics() As Graphics
            Get
                Return gGraphics
            End Get
            Set(ByVal Value As Graphics)
                gGraphics = Value
            End Set
        End Property

        ''' <summary>
        ''' Width and Height must be positive, because Bitmap rejects zero or negative sizes. Every
        ''' other overload chains here, so the bitmap, its Graphics and an empty Rows list exist
        ''' once construction finishes.
        ''' </summary>
        Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer)
            Height = pHeight
            Width = pWidth
            Rows = New Rows()
            BitMap = New Bitmap(Width, Height)
            Graphics = System.Drawing.Graphics.FromImage(BitMap)
        End Sub

        Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pSmoothingMode As Drawing2D.SmoothingMode)
            Me.New(pWidth, pHeight)
            SmoothingMode = pSmoothingMode
        End Sub

        Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pBackgroundColor As Brush)
            Me.New(pWidth, pHeight)
            BackgroundColor = pBackgroundColor
        End Sub

        Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pBackgroundColor As Brush, ByVal pSmoothingMode As Drawing2D.SmoothingMode)
            Me.New(pWidth, pHeight, pBackgroundColor)
            SmoothingMode = pSmoothingMode
        End Sub

        ''' <summary>
        ''' Paints the whole chart in one pass. j is the left edge and i the top edge of the current
        ''' cell; they advance by each cell's drawn width and each row's drawn height. Nothing
        ''' checks that explicit sizes add up to the chart size, and anything drawn outside the
        ''' bitmap is clipped.
        ''' </summary>
        Public Sub DrawChart()
            Dim DrawWidth As Integer
            Dim DrawHeight As Integer
            Dim i As Integer = 0
            Dim j As Integer = 0


            ' The background covers the full chart first, so it stays visible wherever the cells
            ' do not reach.
            Graphics.FillRectangle(BackgroundColor, 0, 0, Width, Height)
            Graphics.SmoothingMode = SmoothingMode
            Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            Graphics.TextContrast = 0

            For Each r As Row In Rows
                ' IIf evaluates both branches, but Rows.Count is at least 1 inside this loop, so
                ' the division never divides by zero. Convert.ToInt16 rounds to the nearest value,
                ' with halves going to even. For example, a height of 100 with 3 rows gives 33.33,
                ' drawn as 33, which leaves one pixel row unpainted at the bottom. A share above
                ' 32767 makes ToInt16 throw OverflowException.
                DrawHeight = IIf(r.Height <> 0, r.Height, Convert.ToInt16(Height / Rows.Count))
                For Each c As Column In r.Columns
                    ' An explicit width does not reduce the share given to the other columns. With
                    ' Width 300, three columns and the first set to 200, the other two still get
                    ' 100 each, so the row spans 400 pixels.
                    DrawWidth = IIf(c.Width <> 0, c.Width, Convert.ToInt16(Width / r.Columns.Count))
                    Graphics.FillRectangle(c.BackgroundBrush, j, i, DrawWidth, DrawHeight)
                    ' The 2-pixel pen is centred on the cell edge, so the borders of neighbouring
                    ' cells overlap along the edge they share.
                    Using lCellPen As New Pen(c.BorderColor, 2)
                        Graphics.DrawRectangle(lCellPen, j, i, DrawWidth, DrawHeight)
                    End Using
                    Graphics.DrawString(c.Text, c.Font, c.FontBrush, j, i)

                    ' Counts only auto-placed bubbles and restarts at 0 for each cell, so
                    ' placement slots are assigned per cell.
                    Dim count As Integer = 0

                    For Each lBubble As Bubble In c.Bubbles
                        ' Both coordinates must be nonzero to be used as an offset; a bubble at X
                        ' 0 and Y 40 is auto-placed. The offset becomes chart coordinates by
                        ' overwriting X and Y, so reading them afterwards gives absolute
                        ' positions, and another DrawChart call adds the cell origin again.
                        ' Auto-placed bubbles also keep their computed X and Y, and when both are
                        ' nonzero they take this branch on a later call.
                        If lBubble.X <> 0 AndAlso lBubble.Y <> 0 Then
                            lBubble.X = j + lBubble.X
                            lBubble.Y = i + lBubble.Y
                        Else
                            count += 1
                            ' Bubbles are auto-placed in the order they were added. The 1st goes
                            ' to the centre, the 2nd to 5th to the centres of the top-left,
                            ' top-right, bottom-left and bottom-right quarters, and the 6th and
                            ' later back to the centre. Placement uses the drawn cell width and
                            ' height. Example: a cell at j=100, i=0 sized 200x100 with a 30x30
                            ' bubble puts slot 1 at (185, 35) and slot 2 at (135, 10).
                            lBubble.X = DrawWidth / 2 + j - lBubble.Width / 2
                            lBubble.Y = DrawHeight / 2 + i - lBubble.Height / 2
                            Select Case count
                                Case 2
                                    ' Each expression is a Double because / divides as floating
                                    ' point, and assigning it to the Integer X or Y rounds to the
                                    ' nearest value. For example, DrawWidth 75 with a bubble width
                                    ' of 30 at j=0 gives 18.75 - 15 = 3.75, which is stored as 4.
                                    lBubble.X = j + DrawWidth / 4 - lBubble.Width / 2
                                    lBubble.Y = i + DrawHeight / 4 - lBubble.Height / 2
                                Case 3
                                    lBubble.X = j + DrawWidth - DrawWidth / 4 - lBubble.Width / 2
                                    lBubble.Y = i + DrawHeight / 4 - lBubble.Height / 2
                                Case 4
                                    lBubble.X = j + DrawWidth / 4 - lBubble.Width / 2
                                    lBubble.Y = i + DrawHeight - DrawHeight / 4 - lBubble.Height / 2
                                Case 5
                                    lBubble.X = j + DrawWidth - DrawWidth / 4 - lBubble.Width / 2
                                    lBubble.Y = i + DrawHeight - DrawHeight / 4 - lBubble.Height / 2
                            End Select
                        End If
                        ' The gradient runs diagonally across the bubble's bounding box, from
                        ' Color1 at the top-left corner to Color2 at the bottom-right corner.
                        Using lgbrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(lBubble.X, lBubble.Y), New Point(lBubble.X + lBubble.Width, lBubble.Y + lBubble.Height), lBubble.Color1, lBubble.Color2)
                            Graphics.FillEllipse(lgbrush, lBubble.X, lBubble.Y, lBubble.Width, lBubble.Height)
                        End Using
                        Using lBubblePen As New Pen(lBubble.BorderColor, 2)
                            Graphics.DrawEllipse(lBubblePen, lBubble.X, lBubble.Y, lBubble.Width, lBubble.Height)
                        End Using
                        ' The label is placed by fixed offsets rather than by measuring the text.
                        ' It starts 20 pixels left of and 5 pixels above the bubble centre,
                        ' whatever the font or text length. For example, a 30x30 bubble at (185,
                        ' 35) has its label at (180, 45).
                        Graphics.DrawString(lBubble.Text, lBubble.Font, lBubble.FontBrush, lBubble.X + lBubble.Width / 2 - 20, lBubble.Y + lBubble.Height / 2 - 5)
                    Next
                    ' The next cell starts at the right edge of this one.
                    j += DrawWidth
                Next
                ' Each row restarts at the left edge and begins directly below the previous row's
                ' drawn height.
                j = 0
                i += DrawHeight
            Next
        End Sub

        ''' <summary>
        ''' Writes the bitmap as it currently stands. Call DrawChart first, because a freshly
        ''' constructed bitmap has nothing drawn on it yet.
        ''' </summary>
        Public Sub Save(ByVal pStream As System.IO.Stream, ByVal pFormat As System.Drawing.Imaging.ImageFormat)
            BitMap.Save(pStream, pFormat)
        End Sub

    End Class

#End Region

End Namespace
