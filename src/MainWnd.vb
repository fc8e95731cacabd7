''' <summary>
''' Window for editing and solving a transportation problem: stores supply, shops demand, and each
''' store/shop pair has a price. A matrix enters from typed sizes, random values or a text file, and
''' always passes through ChangeMatrix, which sizes the window, hands the matrix to TPMD and returns
''' the buttons to base-building. The matrix is edited through TPMD selections and the value box.
''' Once the north-west corner or minimal element method builds a basis, the basis is improved one
''' change at a time or until no cell's potential sum exceeds its price. Each state may be appended
''' to a log file.
''' </summary>
Public Class MainWnd
    ''' <summary>
    ''' Window sizes captured at load: the size without the matrix control, and the smallest allowed
    ''' size.
    ''' </summary>
    Private height_without_matrix, width_without_matrix, minimal_height, minimal_width As Integer
    ''' <summary>
    ''' Set only while a basis exists and saving was checked when the basis was built; every solving
    ''' step checks it before writing a dump.
    ''' </summary>
    Private log_writer As System.IO.TextWriter

    Public Sub New()
        InitializeComponent()
        ' Both new-matrix buttons share one handler, which tells them apart by sender.
        AddHandler Load, AddressOf MainWnd_Load
        AddHandler btnNewValue.Click, AddressOf btnNewValue_Click
        AddHandler btnNewMatrix.Click, AddressOf CreateNewMatrix
        AddHandler btnRandomMatrix.Click, AddressOf CreateNewMatrix
        AddHandler btnOpenMatrix.Click, AddressOf btnOpenMatrix_Click
    End Sub

    Private Sub MainWnd_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' ChangeMatrix fits the window to each matrix from these sizes.
        height_without_matrix = Height - TPMD.Height
        width_without_matrix = Width - TPMD.Width
        minimal_height = Height
        minimal_width = Width
        ' Passing btnNewMatrix as sender builds a zero matrix, so the window opens with one.
        CreateNewMatrix(btnNewMatrix, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Handles both "0" and "~": a zero matrix of the typed size, or one with random capacities
    ''' and prices.
    ''' </summary>
    Private Sub CreateNewMatrix(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Any exception from parsing the sizes or building the matrix lands in the Catch, and the
        ' current matrix stays.
        Dim tpm As TPMatrix, rnd As New Random()
        Try
            tpm = New TPMatrix(Integer.Parse(txtNewHeight.Text), Integer.Parse(txtNewWidth.Text))
        Catch ex As Exception
            MessageBox.Show("Размеры матрицы должны быть целыми положительными числами.", Text)
            Exit Sub
        End Try
        If sender Is btnRandomMatrix Then
            For store As Integer = 0 To tpm.StoresCount - 1
                ' Random.Next excludes its upper bound, so capacities are 1 to 99 and prices 1 to
                ' 9.
                tpm.StoreCaps(store) = rnd.Next(1, 100)
            Next
            For shop As Integer = 0 To tpm.ShopsCount - 1
                tpm.ShopCaps(shop) = rnd.Next(1, 100)
                For store As Integer = 0 To tpm.StoresCount - 1
                    tpm.Prices(store, shop) = rnd.Next(1, 10)
                Next
            Next
        End If
        ChangeMatrix(tpm)
    End Sub

    Private Sub btnOpenMatrix_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim d As New OpenFileDialog()
        d.Filter = "Матрицы (*.txt)|*.txt|Все файлы (*.*)|*.*"
        If d.ShowDialog() = DialogResult.OK Then OpenMatrix(d.FileName)
    End Sub

    ''' <summary>A file that cannot be read as a matrix is refused, and the old matrix stays.</summary>
    Friend Sub OpenMatrix(ByVal path As String)
        Dim tpm As TPMatrix
        Try
            tpm = ReadMatrix(path)
        Catch ex As Exception
            MessageBox.Show("Не удалось прочитать матрицу из файла " & path & ": " & ex.Message, Text)
            Exit Sub
        End Try
        ChangeMatrix(tpm)
    End Sub

    ''' <summary>
    ''' Reads the numbers of a text file: stores, shops, store capacities, shop capacities, then
    ''' the prices store by store. Capacities go through the setters in order, so a balanced file
    ''' loads exactly.
    ''' </summary>
    Friend Shared Function ReadMatrix(ByVal path As String) As TPMatrix
        ' An empty separator array makes Split break on any whitespace, so numbers may be spread
        ' over lines freely.
        Dim n As New Queue(Of String)(IO.File.ReadAllText(path).Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries))
        ' A file "2 3" needs 2 + 3 capacities and 2 × 3 prices after the sizes, 13 numbers in all;
        ' a short file makes Dequeue throw, which OpenMatrix reports, and extra numbers are
        ' ignored.
        Dim tpm As New TPMatrix(Integer.Parse(n.Dequeue()), Integer.Parse(n.Dequeue()))
        For store As Integer = 0 To tpm.StoresCount - 1
            tpm.StoreCaps(store) = Rational.Parse(n.Dequeue())
        Next
        For shop As Integer = 0 To tpm.ShopsCount - 1
            tpm.ShopCaps(shop) = Rational.Parse(n.Dequeue())
        Next
        For store As Integer = 0 To tpm.StoresCount - 1
            For shop As Integer = 0 To tpm.ShopsCount - 1
                tpm.Prices(store, shop) = Rational.Parse(n.Dequeue())
            Next
        Next
        Return tpm
    End Function

    Private Sub btnNewValue_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Row -1 is a shop capacity, column -1 a store capacity; the setters refuse a negative value
        ' before changing anything.
        Try
            If TPMD.Selection.row = -1 Then
                TPMD.Matrix.ShopCaps(TPMD.Selection.column) = Rational.Parse(txtNewValue.Text)
            ElseIf TPMD.Selection.column = -1 Then
                TPMD.Matrix.StoreCaps(TPMD.Selection.row) = Rational.Parse(txtNewValue.Text)
            Else
                TPMD.Matrix.Prices(TPMD.Selection.row, TPMD.Selection.column) = Rational.Parse(txtNewValue.Text)
            End If
        Catch ex As Exception
            MessageBox.Show("Значение должно быть неотрицательным числом: целым или дробью p/q.", Text)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the buttons between building a basis and solving, and opens the log for a new
    ''' basis or closes it.
    ''' </summary>
    Private Sub SetBaseAvailabilityUI(ByVal available As Boolean)
        ' Basis construction is disabled while a basis exists; base change waits until a non-basis
        ' cell is clicked.
        grpFindBase.Enabled = Not available
        btnResetBase.Enabled = available
        btnTillTheEnd.Enabled = available
        btnChangeBase.Enabled = False
        If available AndAlso chkSave.Checked Then
            Try
                ' Opened in append mode with AutoFlush, so each dump reaches the file at once and
                ' earlier runs are kept; if opening fails, the solving steps run without a log.
                log_writer = New IO.StreamWriter(txtSave.Text, True) With {.AutoFlush = True}
            Catch ex As Exception
                MessageBox.Show("Не удалось открыть журнал " & txtSave.Text & ": " & ex.Message, Text)
            End Try
        ElseIf Not available AndAlso Not log_writer Is Nothing Then
            log_writer.Close()
            log_writer = Nothing
        End If
    End Sub

    Private Sub TPMD_ClickEx(ByVal s As Object, ByVal e As WhereEventArgs) Handles TPMD.ClickEx
        ' With a basis built, clicks on the capacity headers are ignored, so only cells can be
        ' selected.
        If TPMD.Matrix.IsBaseDone Then
            If e.Row = -1 Then
                Exit Sub
            End If
            If e.Column = -1 Then
                Exit Sub
            End If
        End If
        TPMD.SetSelection(e.Row, e.Column)
        ' Only a non-basis cell can be proposed for entering the basis.
        btnChangeBase.Enabled = (TPMD.Matrix.IsBaseDone AndAlso Not TPMD.Matrix.IsBase(e.Row, e.Column))
    End Sub

    Private Sub btnNWCorner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNWCorner.Click
        TPMD.Matrix.NorthWestCorner()
        ' The basis is built before the log opens, so the first dump written is the initial basis.
        SetBaseAvailabilityUI(True)
        If Not log_writer Is Nothing Then
            log_writer.Write(TPMD.Matrix.Dump())
        End If
    End Sub

    Private Sub btnMinElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinElement.Click
        TPMD.Matrix.MinimalElement()
        SetBaseAvailabilityUI(True)
        If Not log_writer Is Nothing Then
            log_writer.Write(TPMD.Matrix.Dump())
        End If
    End Sub

    Private Sub btnResetBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetBase.Click
        TPMD.Matrix.ResetBase()
        ' Passing False also closes the log, ending that run's file.
        SetBaseAvailabilityUI(False)
    End Sub

    Private Sub ChangeMatrix(ByVal tpm As TPMatrix)
        ' Each axis gets one more cell than the matrix has, matching the row -1 and column -1 that
        ' hold capacities. With 200 pixels outside the matrix, CellSize 30 and 3 stores, the
        ' height is 200 + 4 × 30 + 1 = 321, raised to the minimal height if that is larger.
        Me.Height = Math.Max(height_without_matrix + (tpm.StoresCount + 1) * TPMD.CellSize + 1, minimal_height)
        Me.Width = Math.Max(width_without_matrix + (tpm.ShopsCount + 1) * TPMD.CellSize + 1, minimal_width)
        TPMD.Matrix = tpm
        ' A new matrix returns the window to basis building and closes any open log.
        SetBaseAvailabilityUI(False)
    End Sub

    Private Sub txtNewValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewValue.KeyPress
        ' Enter applies the typed value as the button does.
        If e.KeyChar = ChrW(Keys.Enter) Then btnNewValue_Click(btnNewValue, System.EventArgs.Empty)
    End Sub

    Private Sub TPMD_SelectionChanged(ByVal s As Object, ByVal e As WhereEventArgs) Handles TPMD.SelectionChanged
        If e.Row = -1 Then
            txtNewValue.Text = TPMD.Matrix.ShopCaps(e.Column).ToString()
        ElseIf e.Column = -1 Then
            txtNewValue.Text = TPMD.Matrix.StoreCaps(e.Row).ToString()
        Else
            txtNewValue.Text = TPMD.Matrix.Prices(e.Row, e.Column).ToString()
        End If
        ' Selecting the old text and focusing the box lets typing replace it, and Enter then
        ' stores it.
        txtNewValue.SelectAll()
        txtNewValue.Focus()
    End Sub

    Private Sub btnChangeBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeBase.Click
        TPMD.Matrix.ChangeBase()
        If Not log_writer Is Nothing Then
            log_writer.Write(TPMD.Matrix.Dump())
        End If
        ' The chosen cell may now be in the basis, so a new cell must be clicked first.
        btnChangeBase.Enabled = False
    End Sub

    Private Sub btnTillTheEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTillTheEnd.Click
        Dim cell As Coord
        ' Each pass scans cells row by row and acts on the first whose potential sum exceeds its
        ' price; after one base change the GoTo restarts the scan from the first cell, and a pass
        ' that finds no such cell ends the loop.
        While True
            For store As Integer = 0 To TPMD.Matrix.StoresCount - 1
                For shop As Integer = 0 To TPMD.Matrix.ShopsCount - 1
                    If TPMD.Matrix.PotentialSum(store, shop) > TPMD.Matrix.Prices(store, shop) Then
                        TPMD.Matrix.ProposeBaseChange(store, shop, cell)
                        TPMD.Matrix.ChangeBase()
                        If Not log_writer Is Nothing Then
                            log_writer.Write(TPMD.Matrix.Dump())
                        End If
                        GoTo continue_loop
                    End If
                Next shop
            Next store
            Exit Sub
continue_loop:
        End While
    End Sub

    Private Sub btnSaveBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveBrowse.Click
        Dim d As New SaveFileDialog()
        d.Filter = "Журналы (*.log)|*.log|Все файлы (*.*)|*.*"
        ' No overwrite prompt, since the log is appended to rather than replaced.
        d.OverwritePrompt = False
        If d.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        txtSave.Text = d.FileName
    End Sub

    Private Sub chkSave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSave.CheckedChanged
        ' The path and browse button are usable only while saving is checked.
        txtSave.Enabled = chkSave.Checked
        btnSaveBrowse.Enabled = chkSave.Checked
    End Sub
End Class
