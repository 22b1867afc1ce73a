' Stand-in for the grid control of namespace C1.Win.C1FlexGrid, which no registry here serves.
' Written from its callers in Form1 and Form2 alone: a control that paints its own grid, with
' fixed header row 0 and fixed column 0, binds a DataTable and raises OwnerDrawCell.
Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' Every Row and Column keeps a back reference to its grid, and each change to a size, caption,
    ''' count or mode calls Relayout, which sums all column widths and row heights into the scroll
    ''' size and repaints. OnPaint walks every cell row by row; in owner-draw mode each cell first
    ''' raises OwnerDrawCell with a fresh style. The picture and style the handler sets then decide
    ''' whether the picture is stretched or left-centred, and whether the text follows.
    ''' </summary>
    Public Enum DrawModeEnum
        Normal
        OwnerDraw
    End Enum

    ''' <summary>
    ''' Only two alignments exist in this stub, and any but Stretch draws the picture at its own
    ''' size at the cell's left, centred up and down; C1FlexGrid's ImageAlignEnum has many more
    ''' members.
    ''' </summary>
    Public Enum ImageAlignEnum
        LeftCenter
        Stretch
    End Enum

    Public Enum DisplayEnum
        Normal
        ImageOnly
    End Enum

    Public Class CellStyle
        Public Property ImageAlign As ImageAlignEnum = ImageAlignEnum.LeftCenter
        Public Property Display As DisplayEnum = DisplayEnum.Normal
    End Class

    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs

        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public Property Image As Image
        Public ReadOnly Property Style As New CellStyle

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Delegate Sub OwnerDrawCellEventHandler(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

    Public Class Row
        Friend Grid As C1FlexGrid
        Private Height As Integer = -1

        ' A row without its own height is Rows.DefaultSize tall.
        Public Property HeightDisplay As Integer
            Get
                Return If(Height < 0, Grid.Rows.DefaultSize, Height)
            End Get
            Set(ByVal value As Integer)
                Height = value
                Grid.Relayout()
            End Set
        End Property
    End Class

    Public Class Column
        Friend Grid As C1FlexGrid
        Private ColWidth As Integer = -1
        Private ColCaption As String = ""

        Public Property Caption As String
            Get
                Return ColCaption
            End Get
            Set(ByVal value As String)
                ColCaption = value
                Grid.Relayout()
            End Set
        End Property

        ' A column without its own width takes the default width of ColumnInfo.
        Public Property Width As Integer
            Get
                Return If(ColWidth < 0, Grid.DefaultColWidth, ColWidth)
            End Get
            Set(ByVal value As Integer)
                ColWidth = value
                Grid.Relayout()
            End Set
        End Property

        Public Property WidthDisplay As Integer
            Get
                Return Width
            End Get
            Set(ByVal value As Integer)
                Width = value
            End Set
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly Grid As C1FlexGrid
        Friend ReadOnly List As New List(Of Row)
        Private RowSize As Integer = 19

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.Grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return List(index)
            End Get
        End Property

        Public Property DefaultSize As Integer
            Get
                Return RowSize
            End Get
            Set(ByVal value As Integer)
                RowSize = value
                Grid.Relayout()
            End Set
        End Property

        Public Property Count As Integer
            Get
                Return List.Count
            End Get
            Set(ByVal value As Integer)
                Do While List.Count > value
                    List.RemoveAt(List.Count - 1)
                Loop
                Do While List.Count < value
                    List.Add(New Row With {.Grid = Grid})
                Loop
                Grid.Relayout()
            End Set
        End Property

        Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            List.RemoveRange(index, count)
            Grid.Relayout()
        End Sub
    End Class

    Public Class ColumnCollection
        Private ReadOnly Grid As C1FlexGrid
        Friend ReadOnly List As New List(Of Column)

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.Grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return List(index)
            End Get
        End Property

        ''' <summary>
        ''' Here the column count changes only through ColumnInfo or DataSource, and each change
        ''' drops all captions and widths; C1FlexGrid instead offers a public settable Cols.Count.
        ''' </summary>
        Friend Sub SetCount(ByVal value As Integer)
            List.Clear()
            For i As Integer = 1 To value
                List.Add(New Column With {.Grid = Grid})
            Next
        End Sub
    End Class

    Public Class C1FlexGrid
        Inherits ScrollableControl
        Implements ComponentModel.ISupportInitialize

        Public Event OwnerDrawCell As OwnerDrawCellEventHandler

        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Cols As ColumnCollection
        Friend DefaultColWidth As Integer = 95
        Private Table As DataTable
        Private Mode As DrawModeEnum = DrawModeEnum.Normal

        Public Sub New()
            Rows = New RowCollection(Me)
            Cols = New ColumnCollection(Me)
            Rows.Count = 50
            Cols.SetCount(10)
            AutoScroll = True
            DoubleBuffered = True
        End Sub

        ' "count,fixed,...,default width,Columns:": the first field is the column count and the
        ' sixth the default column width.
        Public WriteOnly Property ColumnInfo As String
            Set(ByVal value As String)
                Dim Fields() As String = value.Split(","c)
                Cols.SetCount(CInt(Fields(0)))
                DefaultColWidth = CInt(Fields(5))
                Relayout()
            End Set
        End Property

        ' A DataTable gives a column per table column after column 0, captioned with its name, and
        ' a row per data row after header row 0. Nothing unbinds and leaves the grid's own rows.
        Public Property DataSource As Object
            Get
                Return Table
            End Get
            Set(ByVal value As Object)
                Table = TryCast(value, DataTable)
                If Table IsNot Nothing Then
                    Cols.SetCount(Table.Columns.Count + 1)
                    For i As Integer = 0 To Table.Columns.Count - 1
                        Cols.List(i + 1).Caption = Table.Columns(i).ColumnName
                    Next
                    Rows.List.Clear()
                    Rows.Count = Table.Rows.Count + 1
                End If
                Relayout()
            End Set
        End Property

        Public Property DrawMode As DrawModeEnum
            Get
                Return Mode
            End Get
            Set(ByVal value As DrawModeEnum)
                Mode = value
                Relayout()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                If row = 0 Then Return Cols(col).Caption
                If Table Is Nothing OrElse col = 0 OrElse row > Table.Rows.Count Then Return Nothing
                Return Table.Rows(row - 1)(col - 1)
            End Get
        End Property

        Friend Sub Relayout()
            Dim Width As Integer = 0
            Dim Height As Integer = 0
            For Each c As Column In Cols.List
                Width += c.Width
            Next
            For Each r As Row In Rows.List
                Height += r.HeightDisplay
            Next
            AutoScrollMinSize = New Size(Width, Height)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.Window)
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            Dim y As Integer = 0
            For r As Integer = 0 To Rows.Count - 1
                Dim x As Integer = 0
                For c As Integer = 0 To Cols.List.Count - 1
                    Dim Cell As New Rectangle(x, y, Cols(c).Width, Rows(r).HeightDisplay)
                    PaintCell(g, r, c, Cell)
                    x += Cell.Width
                Next
                y += Rows(r).HeightDisplay
            Next
        End Sub

        Private Sub PaintCell(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal cell As Rectangle)
            If row = 0 OrElse col = 0 Then g.FillRectangle(SystemBrushes.Control, cell)
            Dim e As New OwnerDrawCellEventArgs(row, col)
            If Mode = DrawModeEnum.OwnerDraw Then RaiseEvent OwnerDrawCell(Me, e)

            g.SetClip(cell)
            If e.Image IsNot Nothing Then
                If e.Style.ImageAlign = ImageAlignEnum.Stretch Then
                    g.DrawImage(e.Image, cell)
                Else
                    g.DrawImage(e.Image, cell.X, cell.Y + (cell.Height - e.Image.Height) \ 2, e.Image.Width, e.Image.Height)
                End If
            End If
            If e.Style.Display <> DisplayEnum.ImageOnly Then
                TextRenderer.DrawText(g, Convert.ToString(Item(row, col)), Font, cell, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            End If
            g.ResetClip()
            g.DrawRectangle(SystemPens.ControlDark, cell.X, cell.Y, cell.Width - 1, cell.Height - 1)
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
