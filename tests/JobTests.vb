<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test for each thing a user does, on a shown MainWnd driven as a user drives it:
''' buttons by PerformClick and the matrix by mouse clicks. Dialogs and message boxes are not
''' opened.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from its own freshly shown
    ''' window and temporary file, and Dispose closes and deletes them.
    ''' </summary>
    Private ReadOnly wnd As New MainWnd()
    Private ReadOnly file As String = IO.Path.GetTempFileName()

    ''' <summary>
    ''' Showing the window and pumping pending messages once lets it be created and laid out before
    ''' a test reads sizes such as Bottom or ClientSize, or clicks the matrix.
    ''' </summary>
    Public Sub New()
        wnd.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        wnd.Close()
        IO.File.Delete(file)
    End Sub

    ''' <summary>Opens the README's example, as "..." does once the dialog is closed.</summary>
    Private Sub OpenExample()
        ' The first line holds the store and shop counts, then come the store capacities, the shop
        ' capacities and one price row per store. Supply 20+30+50 and demand 10+40+50 are both
        ' 100.
        IO.File.WriteAllText(file, "3 3" & vbLf & "20 30 50" & vbLf & "10 40 50" & vbLf & "4 6 1" & vbLf & "2 5 3" & vbLf & "3 2 7" & vbLf)
        wnd.OpenMatrix(file)
    End Sub

    ''' <summary>A mouse click at a point of the matrix control.</summary>
    Private Sub ClickAt(x As Integer, y As Integer)
        ' OnMouseDown is protected, so reflection calls it on the matrix control directly with a
        ' single left click and no wheel delta, without going through real window messages.
        Dim onMouseDown = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        onMouseDown.Invoke(wnd.TPMD, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>A click on the middle of a cell; row or column -1 is a capacity header.</summary>
    Private Sub ClickCell(row As Integer, column As Integer)
        ' Cell (row, column) starts one cell right and down, past the header strip. With size 30,
        ' ClickCell(1, 2) clicks at (105, 75), and row -1 lands in the top header row.
        Dim size As Integer = wnd.TPMD.CellSize
        ClickAt((column + 1) * size + size \ 2, (row + 1) * size + size \ 2)
    End Sub

    ''' <summary>The matrix control as it paints itself.</summary>
    Private Function Picture() As Bitmap
        ' The protected OnPaint draws into an off-screen bitmap of the control's size, so single
        ' pixels can be checked without capturing the screen.
        Dim onPaint = GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim bmp As New Bitmap(wnd.TPMD.Width, wnd.TPMD.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            onPaint.Invoke(wnd.TPMD, New Object() {New PaintEventArgs(g, wnd.TPMD.ClientRectangle)})
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub StartShowsAFirstMatrixFittedWithOnlyBaseFindingOn()
        Assert.Equal(5, wnd.TPMD.Matrix.StoresCount)
        Assert.Equal(5, wnd.TPMD.Matrix.ShopsCount)
        ' The expected height is one header row and five matrix rows, plus one pixel.
        Assert.Equal(6 * wnd.TPMD.CellSize + 1, wnd.TPMD.Height)
        Assert.True(wnd.TPMD.Bottom < wnd.ClientSize.Height)
        Assert.True(wnd.grpFindBase.Enabled)
        ' Before a basis exists, only the basis-finding group may be used.
        Assert.False(wnd.btnResetBase.Enabled OrElse wnd.btnChangeBase.Enabled OrElse wnd.btnTillTheEnd.Enabled)
    End Sub

    <Fact>
    Public Sub ZeroButtonMakesAZeroMatrixOfTheTypedSizeAndFitsTheWindow()
        ' The gap under the control is measured before the resize and compared after it, so the
        ' window must grow with the new matrix.
        Dim margin As Integer = wnd.ClientSize.Height - wnd.TPMD.Bottom
        wnd.txtNewHeight.Text = "7"
        wnd.txtNewWidth.Text = "6"
        wnd.btnNewMatrix.PerformClick()
        Assert.Equal(7, wnd.TPMD.Matrix.StoresCount)
        Assert.Equal(6, wnd.TPMD.Matrix.ShopsCount)
        ' Index 6 and (6, 5) are the last store and the last price, so the new matrix really has
        ' the typed size.
        Assert.Equal("0", wnd.TPMD.Matrix.StoreCaps(6).ToString())
        Assert.Equal("0", wnd.TPMD.Matrix.Prices(6, 5).ToString())
        Assert.Equal(margin, wnd.ClientSize.Height - wnd.TPMD.Bottom)
    End Sub

    <Fact>
    Public Sub RandomButtonMakesBalancedPositiveCapacitiesAndPrices()
        wnd.btnRandomMatrix.PerformClick()
        Dim m As TPMatrix = wnd.TPMD.Matrix, supply As Rational = 0, demand As Rational = 0
        For j As Integer = 0 To m.ShopsCount - 1
            demand += m.ShopCaps(j)
        Next
        For i As Integer = 0 To m.StoresCount - 1
            supply += m.StoreCaps(i)
            For j As Integer = 0 To m.ShopsCount - 1
                Assert.True(m.Prices(i, j) > 0)
            Next
        Next
        Assert.True(supply > 0)
        ' The random matrix must be balanced: store capacities and shop capacities are summed as
        ' Rational and must be equal.
        Assert.True(supply = demand)
    End Sub

    <Fact>
    Public Sub OpenReadsTheReadmeFormat()
        OpenExample()
        Dim m As TPMatrix = wnd.TPMD.Matrix
        Assert.Equal("20 30 50 | 10 40 50 | 2", String.Format("{0} {1} {2} | {3} {4} {5} | {6}", m.StoreCaps(0), m.StoreCaps(1), m.StoreCaps(2), m.ShopCaps(0), m.ShopCaps(1), m.ShopCaps(2), m.Prices(2, 1)))
        ' Three rows plus the header row, plus one pixel.
        Assert.Equal(4 * wnd.TPMD.CellSize + 1, wnd.TPMD.Height)
    End Sub

    <Fact>
    Public Sub ClickSelectsACellOrHeaderAndFillsTheValueBoxButNotOnTheBorder()
        OpenExample()
        ' Header column 1 shows ShopCaps(1) = 40, and the whole text is selected. Cell (1, 2) then
        ' shows price 3 from the row "2 5 3".
        ClickCell(-1, 1)
        Assert.Equal("40", wnd.txtNewValue.Text)
        Assert.Equal("40", wnd.txtNewValue.SelectedText)
        ClickCell(1, 2)
        Assert.Equal("3", wnd.txtNewValue.Text)
        ' A click on the bottom-right border pixel must leave the earlier selection (1, 2)
        ' unchanged.
        ClickAt(wnd.TPMD.Width - 1, wnd.TPMD.Height - 1)
        Assert.Equal(1, wnd.TPMD.Selection.row)
        Assert.Equal(2, wnd.TPMD.Selection.column)
    End Sub

    <Fact>
    Public Sub ApplyEditsTheSelectedCapacityOrPrice()
        OpenExample()
        ' Raising store 0 from 20 to 25 adds 5 to supply, and shop 0 goes from 10 to 15 to keep
        ' the two totals equal.
        ClickCell(0, -1)
        wnd.txtNewValue.Text = "25"
        wnd.btnNewValue.PerformClick()
        Assert.Equal("25", wnd.TPMD.Matrix.StoreCaps(0).ToString())
        Assert.Equal("15", wnd.TPMD.Matrix.ShopCaps(0).ToString())
        ClickCell(1, 1)
        wnd.txtNewValue.Text = "3/4"
        wnd.btnNewValue.PerformClick()
        Assert.Equal("3/4", wnd.TPMD.Matrix.Prices(1, 1).ToString())
    End Sub

    <Fact>
    Public Sub NorthWestCornerBuildsTheBasisWithCost()
        OpenExample()
        wnd.btnNWCorner.PerformClick()
        ' Dump lists base cells 1-based as "(row,col) -> quantity", and (3,2) with 0 is a
        ' degenerate base cell. Cost: 10·4 + 10·6 + 30·5 + 0·2 + 50·7 = 600.
        Assert.Contains("(1,1) -> 10" & vbLf & "(1,2) -> 10" & vbLf & "(2,2) -> 30" & vbLf & "(3,2) -> 0" & vbLf & "(3,3) -> 50", wnd.TPMD.Matrix.Dump().Replace(vbCr, ""))
        Assert.Equal("600", wnd.TPMD.Matrix.GetCost().ToString())
        Assert.False(wnd.grpFindBase.Enabled)
        Assert.True(wnd.btnResetBase.Enabled AndAlso wnd.btnTillTheEnd.Enabled)
    End Sub

    <Fact>
    Public Sub MinimalElementBuildsTheBasisWithCost()
        OpenExample()
        wnd.btnMinElement.PerformClick()
        Assert.Contains("(1,3) -> 20" & vbLf & "(2,1) -> 10" & vbLf & "(3,2) -> 40" & vbLf & "(2,3) -> 20" & vbLf & "(3,3) -> 10", wnd.TPMD.Matrix.Dump().Replace(vbCr, ""))
        ' Cost: 20·1 + 10·2 + 40·2 + 20·3 + 10·7 = 250.
        Assert.Equal("250", wnd.TPMD.Matrix.GetCost().ToString())
        ' The basis is reset first, because while a basis exists the basis-finding group is
        ' disabled.
        wnd.btnResetBase.PerformClick()
        ClickCell(0, 0)
        wnd.txtNewValue.Text = "3/4"
        wnd.btnNewValue.PerformClick()
        wnd.btnMinElement.PerformClick()
        Assert.Contains("(1,1) -> 10" & vbLf & "(1,3) -> 10" & vbLf & "(3,2) -> 40" & vbLf & "(2,3) -> 30" & vbLf & "(3,3) -> 10", wnd.TPMD.Matrix.Dump().Replace(vbCr, ""))
        ' With price (1,1) at 3/4, the cost is 10·3/4 + 10·1 + 40·2 + 30·3 + 10·7 = 515/2.
        Assert.Equal("515/2", wnd.TPMD.Matrix.GetCost().ToString())
    End Sub

    <Fact>
    Public Sub ResetBaseOpensCapacityEditingAgain()
        OpenExample()
        wnd.btnNWCorner.PerformClick()
        ClickCell(-1, 0)
        ' While a basis exists, the header of shop 0 gives 4. After the reset it gives the
        ' capacity 10 again.
        Assert.Equal("4", wnd.txtNewValue.Text)
        wnd.btnResetBase.PerformClick()
        Assert.False(wnd.TPMD.Matrix.IsBaseDone)
        Assert.True(wnd.grpFindBase.Enabled)
        ClickCell(-1, 0)
        Assert.Equal("10", wnd.txtNewValue.Text)
    End Sub

    <Fact>
    Public Sub ClickOnANonBaseCellShowsItsProposal()
        OpenExample()
        wnd.btnNWCorner.PerformClick()
        ' From the north-west basis, the potentials give 11 for cell (0,2) against its price 1, so
        ' bringing it in lowers the cost.
        ClickCell(0, 2)
        Assert.True(wnd.btnChangeBase.Enabled)
        Dim size As Integer = wnd.TPMD.CellSize, bmp As Bitmap = Picture()
        ' The leaving cell (0,1) is red, and a ghost line joins (0,2) to its nearest base cell below.
        Assert.Equal(Color.PaleVioletRed.ToArgb(), bmp.GetPixel(2 * size + size - 3, size + 3).ToArgb())
        ' The red pixel lies just inside the top-right corner of cell (0,1). The blue point is the
        ' middle of column 2, a quarter of the way into row 1.
        Assert.Equal(Color.DeepSkyBlue.ToArgb(), bmp.GetPixel(3 * size + size \ 2, 2 * size + size \ 4).ToArgb())
    End Sub

    <Fact>
    Public Sub ChangeBaseFollowsTheShownCycle()
        OpenExample()
        wnd.btnNWCorner.PerformClick()
        ClickCell(0, 2)
        wnd.btnChangeBase.PerformClick()
        ' The cycle (0,2)+ (0,1)− (2,1)+ (2,2)− changes the cost by 1 − 6 + 2 − 7 = −10 per unit.
        ' Moving 10 units takes it from 600 to 500.
        Assert.Equal("500", wnd.TPMD.Matrix.GetCost().ToString())
        Assert.True(wnd.TPMD.Matrix.IsBase(0, 2))
        Assert.False(wnd.TPMD.Matrix.IsBase(0, 1))
        Assert.False(wnd.btnChangeBase.Enabled)
    End Sub

    <Fact>
    Public Sub TillTheEndReachesTheOptimum()
        OpenExample()
        wnd.btnNWCorner.PerformClick()
        wnd.btnTillTheEnd.PerformClick()
        ' Starting from the north-west cost of 600, the steps end at 220.
        Assert.Equal("220", wnd.TPMD.Matrix.GetCost().ToString())
    End Sub

    <Fact>
    Public Sub CheckedLogHoldsTheProblemAndEachStep()
        Dim log As String = IO.Path.GetTempFileName()
        OpenExample()
        ' The log path is set after logging is turned on and before the first basis is built, so
        ' iteration 0 is written together with the problem.
        wnd.chkSave.Checked = True
        wnd.txtSave.Text = log
        wnd.btnNWCorner.PerformClick()
        ClickCell(0, 2)
        wnd.btnChangeBase.PerformClick()
        ' The log is read before the reset and before the temporary file is deleted. The costs 600
        ' and 500 match the north-west and cycle steps checked above.
        Dim text As String = IO.File.ReadAllText(log)
        wnd.btnResetBase.PerformClick()
        IO.File.Delete(log)
        Assert.Contains("Ёмкости складов: 20 30 50", text)
        Assert.Contains("Итерация №0.", text)
        Assert.Contains("Текущая стоимость: 600", text)
        Assert.Contains("Итерация №1.", text)
        Assert.Contains("Текущая стоимость: 500", text)
    End Sub
End Class
