' A Windows Forms control that draws a transportation matrix: store capacities down the left
' column, shop capacities across the top row, the total cost in the top-left corner, and price,
' potential sum and quantity inside each cell. Header positions use index -1, so GetCellRectangle
' and GetCellCenter map (row, column) to pixels by shifting both indices by one cell. SetSelection
' works out the proposed base change for a selected non-basis cell and keeps it in the cycle,
' loser and neighbor fields, which OnPaint then draws. Mouse clicks are only turned into ClickEx
' events; selecting a cell is left to whoever handles them. The matrix's Changed event decides
' whether to repaint everything or only one cell.
Imports System.ComponentModel

Friend Class TPMatrixDisplay
    Private Structure ExtraColor
        Dim where As Coord
        Dim which As Brush
    End Structure

    ''' <summary>
    ''' Basis and selection dots have a diameter of m_cell_size divided by this, so 10 pixels at the
    ''' default size of 50.
    ''' </summary>
    Private Const m_circle_size_factor As Integer = 5

    ''' <summary>
    ''' Every value drawn is read from this matrix on each paint; its Changed event is handled in
    ''' m_tpm_Changed.
    ''' </summary>
    Private WithEvents m_tpm As TPMatrix
    Private m_cell_size As Integer = 50
    Private m_selection As Coord
    ''' <summary>
    ''' Nearest basis cells above, below, left and right of a selected non-basis cell, or Nothing
    ''' where that side has none; filled by SetSelection and drawn as ghost lines.
    ''' </summary>
    Private neighbor_left As Integer?, neighbor_right As Integer?, neighbor_up As Integer?, neighbor_down As Integer?
    ''' <summary>
    ''' Proposed cycle for the selected non-basis cell, from ProposeBaseChange; OnPaint marks its
    ''' nodes with alternating + and - signs.
    ''' </summary>
    Private m_cycle As ObjectModel.ReadOnlyCollection(Of Coord)
    ''' <summary>
    ''' Passed to ProposeBaseChange with the cycle, then read by OnPaint to shade the leaving cell.
    ''' </summary>
    Private m_loser As Coord

    Private Shared ReadOnly BackgroundBrush As Brush = Brushes.White
    Private Shared ReadOnly ForegroundBrush As Brush = Brushes.Black
    Private Shared ReadOnly SelectBrush As Brush = Brushes.LightSkyBlue
    Private Shared ReadOnly GhostBrush As Brush = Brushes.DeepSkyBlue
    Private Shared ReadOnly SuitableBrush As Brush = Brushes.MediumAquamarine
    Private Shared ReadOnly SuitableSelectBrush As Brush = Brushes.DarkSeaGreen
    Private Shared ReadOnly LoserBrush As Brush = Brushes.PaleVioletRed
    Private Shared ReadOnly ForegroundPen As Pen = Pens.Black
    Private Shared ReadOnly GhostPen As Pen = Pens.DeepSkyBlue
    Private Shared ReadOnly DelimiterPen As Pen = Pens.DimGray
    Private Shared m_mockup_tpm As TPMatrix
    Private Shared m_text_format As StringFormat

    <DefaultValue(50)> _
    <Category("Layout")> _
    <Description("Width and height of one cell.")> _
    Public Property CellSize() As Integer
        Get
            Return m_cell_size
        End Get
        Set(value As Integer)
            ' Zero or negative sizes are rejected, since every pixel position is a multiple of the
            ' size.
            If value <= 0 Then
                Throw New ArgumentException()
            End If
            m_cell_size = value
            ' The control's size depends on the cell size, so it is recomputed at once.
            ResizeAppropriately()
        End Set
    End Property

    <Browsable(False)> _
    Public Property Matrix() As TPMatrix
        Get
            Return m_tpm
        End Get
        Set(value As TPMatrix)
            m_tpm = value
            ' Resetting to the first cell also recomputes the cycle and neighbors for the new
            ' matrix.
            SetSelection(0, 0)
            ResizeAppropriately()
            Invalidate()
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Selection() As Coord
        Get
            Return m_selection
        End Get
    End Property

    Shared Sub New()
        ' One centered format is shared by all labels and values, each drawn in the middle of its
        ' rectangle.
        m_text_format = New StringFormat()
        m_text_format.Alignment = StringAlignment.Center
        m_text_format.LineAlignment = StringAlignment.Center
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Opaque stops the background from being erased, so OnPaint fills every area itself;
        ' double buffering avoids flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' Reports the clicked cell, with -1 as the row for shop headers and -1 as the column for store
    ''' headers.
    ''' </summary>
    Public Event ClickEx(s As Object, e As WhereEventArgs)
    Public Event SelectionChanged(s As Object, e As WhereEventArgs)

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.DesignMode Then
            m_tpm = m_mockup_tpm
        End If
        If m_tpm Is Nothing Then Exit Sub

        With e.Graphics
            'BACK AND FORE grounds
            Dim header_rect As Rectangle = GetCellRectangle(-1, -1)
            .FillRectangle(SystemBrushes.Control, header_rect)
            ' These three fills cover the store column, the shop row and the grid; the corner cell
            ' was filled with the control color just above.
            .FillRectangle(BackgroundBrush, 0, m_cell_size, m_cell_size, m_cell_size * m_tpm.StoresCount)
            .FillRectangle(BackgroundBrush, m_cell_size, 0, m_cell_size * m_tpm.ShopsCount, m_cell_size)
            .FillRectangle(BackgroundBrush, m_cell_size, m_cell_size, m_cell_size * m_tpm.ShopsCount, m_cell_size * m_tpm.StoresCount)
            'SELECTION BACKGROUND
            .FillRectangle(SelectBrush, GetCellRectangle(m_selection.row, m_selection.column))
            'SUM
            If m_tpm.IsBaseDone AndAlso e.ClipRectangle.IntersectsWith(header_rect) Then .DrawString(m_tpm.GetCost().ToString(), Font, ForegroundBrush, header_rect, m_text_format)
            'STORES LABELS
            Dim master_r As Rectangle = New Rectangle(0, m_cell_size, m_cell_size, m_cell_size)
            For r% = 0 To m_tpm.StoresCount - 1
                ' Each rectangle is still offset when it is outside the clip, so positions stay
                ' right for later rows.
                If e.ClipRectangle.IntersectsWith(master_r) Then
                    .DrawRectangle(ForegroundPen, master_r)
                    .DrawString(m_tpm.StoreCaps(r).ToString(), Font, ForegroundBrush, master_r, m_text_format)
                End If
                master_r.Offset(0, m_cell_size)
            Next
            'SHOPS LABELS
            master_r = New Rectangle(m_cell_size, 0, m_cell_size, m_cell_size)
            For c% = 0 To m_tpm.ShopsCount - 1
                If e.ClipRectangle.IntersectsWith(master_r) Then
                    .DrawRectangle(ForegroundPen, master_r)
                    .DrawString(m_tpm.ShopCaps(c).ToString(), Font, ForegroundBrush, master_r, m_text_format)
                End If
                master_r.Offset(m_cell_size, 0)
            Next
            'GRID CELLS
            master_r = New Rectangle(m_cell_size, m_cell_size, m_cell_size, m_cell_size)
            For r% = 0 To m_tpm.StoresCount - 1
                For c% = 0 To m_tpm.ShopsCount - 1
                    If e.ClipRectangle.IntersectsWith(master_r) Then
                        'BACKGROUND
                        If m_tpm.IsBaseDone AndAlso m_tpm.PotentialSum(r, c) > m_tpm.Prices(r, c) Then
                            'POSITIVE COST
                            If m_selection.row = r AndAlso m_selection.column = c Then
                                .FillRectangle(SuitableSelectBrush, master_r)
                            Else
                                .FillRectangle(SuitableBrush, master_r)
                            End If
                        ElseIf m_tpm.IsBaseDone AndAlso Not m_tpm.IsBase(m_selection.row, m_selection.column) AndAlso r = m_loser.row AndAlso c = m_loser.column Then
                            'MINIMUM
                            .FillRectangle(LoserBrush, master_r)
                        End If
                        .DrawRectangle(ForegroundPen, master_r)
                        'PRICE AND POTENTIAL SUM
                        Dim price_area As New RectangleF(master_r.X, master_r.Y, master_r.Width, master_r.Height)
                        price_area.Width /= 2
                        price_area.Height /= 2
                        .DrawString(m_tpm.Prices(r, c).ToString(), Font, ForegroundBrush, price_area, m_text_format)
                        price_area.Offset(price_area.Width, 0)
                        If m_tpm.IsBaseDone AndAlso Not m_tpm.IsBase(r, c) Then .DrawString(m_tpm.PotentialSum(r, c).ToString(), Font, GhostBrush, price_area, m_text_format)
                        price_area.Offset(0, price_area.Height)
                        'QUANTITY
                        If m_tpm.IsBaseDone AndAlso m_tpm.IsBase(r, c) Then
                            ' The offset of m_cell_size \ 10 centers the dot on the quarter's
                            ' top-left corner, which is the cell center: at size 50 a 10-pixel dot
                            ' starts 5 pixels up and left of the center.
                            .FillEllipse(ForegroundBrush, price_area.Left - m_cell_size \ 10, price_area.Top - m_cell_size \ 10, m_cell_size \ m_circle_size_factor, m_cell_size \ m_circle_size_factor)
                            .DrawString(m_tpm.Quantity(r, c).ToString(), Font, ForegroundBrush, price_area, m_text_format)
                        End If
                    End If
                    master_r.Offset(m_cell_size, 0)
                Next
                ' The inner loop moved the rectangle ShopsCount cells to the right, so it goes
                ' back to the first column and down one row.
                master_r.Offset(-m_cell_size * m_tpm.ShopsCount, m_cell_size)
            Next

            'GHOST CYCLE
            If m_tpm.IsBaseDone AndAlso Not m_tpm.IsBase(m_selection.row, m_selection.column) Then
                Dim plus_sign As Boolean = True
                ' Signs alternate in cycle order, with + on the first node; each is drawn in the
                ' bottom-left quarter of its cell.
                For Each node As Coord In m_cycle
                    .DrawString(IIf(plus_sign, "+", "-").ToString(), Font, ForegroundBrush, New RectangleF(m_cell_size * (node.column + 1), m_cell_size * (node.row + 1) + m_cell_size \ 2, m_cell_size \ 2, m_cell_size \ 2), m_text_format)
                    plus_sign = Not plus_sign
                Next
            End If
            'NETWORK
            .DrawLine(DelimiterPen, m_cell_size, m_cell_size, m_cell_size, m_cell_size * (m_tpm.StoresCount + 1))
            .DrawLine(DelimiterPen, m_cell_size, m_cell_size, m_cell_size * (m_tpm.ShopsCount + 1), m_cell_size)
            If m_tpm.IsBaseDone Then
                'LINES
                Dim first_idx%, last_idx%
                ' A horizontal line in each row links the centers of its first and last basis
                ' cells; for example, basis cells in columns 1 and 4 give a line from the center
                ' of column 1 to that of column 4. Rows with no basis cell keep first_idx at -1
                ' and get no line.
                For r% = 0 To m_tpm.StoresCount - 1
                    first_idx = -1
                    For c% = 0 To m_tpm.ShopsCount - 1
                        If m_tpm.IsBase(r, c) Then
                            If first_idx = -1 Then first_idx = c%
                            last_idx = c%
                        End If
                    Next
                    If first_idx <> -1 Then
                        .DrawLine(DelimiterPen, m_cell_size + m_cell_size * first_idx + m_cell_size \ 2, m_cell_size + m_cell_size * r + m_cell_size \ 2, m_cell_size + m_cell_size * last_idx + m_cell_size \ 2, m_cell_size + m_cell_size * r + m_cell_size \ 2)
                    End If
                Next
                ' The same for each column, with vertical lines from the topmost to the bottommost
                ' basis cell.
                For c% = 0 To m_tpm.ShopsCount - 1
                    first_idx = -1
                    For r% = 0 To m_tpm.StoresCount - 1
                        If m_tpm.IsBase(r, c) Then
                            If first_idx = -1 Then first_idx = r%
                            last_idx = r%
                        End If
                    Next
                    If first_idx <> -1 Then
                        .DrawLine(DelimiterPen, m_cell_size + m_cell_size * c + m_cell_size \ 2, m_cell_size + m_cell_size * first_idx + m_cell_size \ 2, m_cell_size + m_cell_size * c + m_cell_size \ 2, m_cell_size + m_cell_size * last_idx + m_cell_size \ 2)
                    End If
                Next
            End If
            'GHOST LINES
            If m_tpm.IsBaseDone AndAlso Not m_tpm.IsBase(m_selection.row, m_selection.column) Then
                ' A ghost dot on the selected cell, with a line to each nearest basis neighbor
                ' found by SetSelection.
                Dim cell_center As Point = GetCellCenter(m_selection.row, m_selection.column)
                .FillEllipse(GhostBrush, cell_center.X - m_cell_size \ 10, cell_center.Y - m_cell_size \ 10, m_cell_size \ m_circle_size_factor, m_cell_size \ m_circle_size_factor)
                If neighbor_up.HasValue Then .DrawLine(GhostPen, cell_center, GetCellCenter(neighbor_up, m_selection.column))
                If neighbor_down.HasValue Then .DrawLine(GhostPen, cell_center, GetCellCenter(neighbor_down, m_selection.column))
                If neighbor_left.HasValue Then .DrawLine(GhostPen, cell_center, GetCellCenter(m_selection.row, neighbor_left))
                If neighbor_right.HasValue Then .DrawLine(GhostPen, cell_center, GetCellCenter(m_selection.row, neighbor_right))
            End If
        End With
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Integer division turns pixels into indices shifted by one for the headers; at size 50, a
        ' click at X=120, Y=30 gives i = -1 and j = 1, the header of shop 1.
        Dim i% = e.Y \ m_cell_size - 1, j% = e.X \ m_cell_size - 1
        If m_tpm Is Nothing Then Exit Sub
        If i < -1 OrElse i >= m_tpm.StoresCount Then Exit Sub
        If j < -1 OrElse j >= m_tpm.ShopsCount Then Exit Sub
        ' The corner cost cell is not clickable; both header strips are.
        If i = -1 AndAlso j = -1 Then Exit Sub
        RaiseEvent ClickEx(Me, New WhereEventArgs(i, j))
    End Sub

    ''' <summary>
    ''' Selects a cell or a capacity header. A cell outside a finished basis also gets its proposed
    ''' base change: the cycle, the leaving cell and the nearest basis cells in its row and column.
    ''' </summary>
    Public Sub SetSelection(row As Integer, column As Integer)
        m_selection = New Coord(row, column)
        ' The cycle and neighbors are only recomputed for non-basis cells; otherwise they keep
        ' their old values, which OnPaint does not use.
        If m_tpm.IsBaseDone AndAlso Not m_tpm.IsBase(row, column) Then
            m_cycle = m_tpm.ProposeBaseChange(row, column, m_loser)
            neighbor_up = Nothing : neighbor_down = Nothing : neighbor_left = Nothing : neighbor_right = Nothing
            For r% = 0 To m_tpm.StoresCount - 1
                ' The last basis row above the selection wins, so neighbor_up is the nearest one;
                ' for neighbor_down only the first one below is kept.
                If m_tpm.IsBase(r, column) AndAlso r < row Then neighbor_up = r
                If m_tpm.IsBase(r, column) AndAlso r > row AndAlso Not neighbor_down.HasValue Then neighbor_down = r
            Next
            For c% = 0 To m_tpm.ShopsCount - 1
                ' The same rule across columns: the nearest basis column on each side of the
                ' selection.
                If m_tpm.IsBase(row, c) AndAlso c < column Then neighbor_left = c
                If m_tpm.IsBase(row, c) AndAlso c > column AndAlso Not neighbor_right.HasValue Then neighbor_right = c
            Next
        End If
        RaiseEvent SelectionChanged(Me, New WhereEventArgs(row, column))
        Invalidate()
    End Sub

    Private Sub ResizeAppropriately()
        If m_tpm Is Nothing Then Exit Sub
        ' The extra pixel makes room for the right and bottom border lines; with 3 shops, 2 stores
        ' and size 50 the control is 201 by 151.
        Size = New Size((m_tpm.ShopsCount + 1) * m_cell_size + 1, (m_tpm.StoresCount + 1) * m_cell_size + 1)
    End Sub

    Private Sub m_tpm_Changed(sender As Object, e As WhereEventArgs) Handles m_tpm.Changed
        ' A change at (-1, -1) means the whole matrix changed: the selection is set again to
        ' rebuild the proposed cycle, and it moves to the first cell if it sits on a header once
        ' the basis is done.
        If e.Row = -1 AndAlso e.Column = -1 Then
            If m_tpm.IsBaseDone AndAlso (m_selection.row = -1 OrElse m_selection.column = -1) Then
                SetSelection(0, 0)
            Else
                SetSelection(m_selection.row, m_selection.column)
            End If
            Invalidate()
        Else
            ' A change to one cell repaints only that cell, plus the corner cost once the basis is
            ' done, since the total may have changed.
            Invalidate(GetCellRectangle(e.Row, e.Column))
            If m_tpm.IsBaseDone Then
                Invalidate(GetCellRectangle(-1, -1))
            End If
        End If
    End Sub

    Private Function GetCellRectangle(row As Integer, column As Integer) As Rectangle
        ' Index -1 maps to the header strip at 0; at size 50, row 0 and column 2 give the
        ' rectangle at X=150, Y=50.
        GetCellRectangle.X = (column + 1) * m_cell_size
        GetCellRectangle.Y = (row + 1) * m_cell_size
        GetCellRectangle.Width = m_cell_size
        GetCellRectangle.Height = m_cell_size
    End Function

    Private Function GetCellCenter(row As Integer, column As Integer) As Point
        ' The same shift as GetCellRectangle plus half a cell; rows and columns of basis lines are
        ' drawn through these points.
        GetCellCenter.X = m_cell_size * (column + 1) + m_cell_size \ 2
        GetCellCenter.Y = m_cell_size * (row + 1) + m_cell_size \ 2
    End Function

End Class
''' <summary>
''' One matrix entry: its price, its shipped quantity, and flags for basis membership and for having
''' been visited.
''' </summary>
Structure Cell
    Dim price, quantity As Rational
    Dim is_base As Boolean
    Dim visited As Boolean
End Structure
