Public Class MainWnd
    Private height_without_matrix, width_without_matrix, minimal_height, minimal_width As Integer
    Private log_writer As System.IO.TextWriter

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf MainWnd_Load
        AddHandler btnNewValue.Click, AddressOf btnNewValue_Click
        AddHandler btnNewMatrix.Click, AddressOf CreateNewMatrix
        AddHandler btnRandomMatrix.Click, AddressOf CreateNewMatrix
        AddHandler btnOpenMatrix.Click, AddressOf btnOpenMatrix_Click
    End Sub

    Private Sub TPMD_ClickEx(ByVal s As Object, ByVal e As WhereEventArgs) Handles TPMD.ClickEx
        ' Once a base exists, the capacity headers (row or column -1) can no longer be selected;
        ' before that, they can be selected for editing.
        If TPMD.Matrix.IsBaseDone Then
            If e.Row = -1 Then
                Exit Sub
            End If
            If e.Column = -1 Then
                Exit Sub
            End If
        End If
        TPMD.SetSelection(e.Row, e.Column)
        ' A base change is offered only for a cell outside the base of a finished plan.
        btnChangeBase.Enabled = (TPMD.Matrix.IsBaseDone AndAlso Not TPMD.Matrix.IsBase(e.Row, e.Column))
    End Sub

    Private Sub btnNWCorner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNWCorner.Click
        TPMD.Matrix.NorthWestCorner()
        SetBaseAvailabilityUI(True)
        ' Logging is skipped while log_writer is Nothing.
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
        SetBaseAvailabilityUI(False)
    End Sub

    Private Sub ChangeMatrix(ByVal tpm As TPMatrix)
        ' One extra cell holds the capacity header, plus one pixel. With 100 pixels outside the
        ' matrix, 5 stores and CellSize 30, the height is 100 + 6*30 + 1 = 281, never less than
        ' minimal_height.
        Me.Height = Math.Max(height_without_matrix + (tpm.StoresCount + 1) * TPMD.CellSize + 1, minimal_height)
        Me.Width = Math.Max(width_without_matrix + (tpm.ShopsCount + 1) * TPMD.CellSize + 1, minimal_width)
        TPMD.Matrix = tpm
        SetBaseAvailabilityUI(False)
    End Sub

    Private Sub txtNewValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewValue.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then btnNewValue_Click(btnNewValue, System.EventArgs.Empty)
    End Sub

    Private Sub TPMD_SelectionChanged(ByVal s As Object, ByVal e As WhereEventArgs) Handles TPMD.SelectionChanged
        ' Row -1 is the header of shop capacities, and column -1 the header of store capacities.
        If e.Row = -1 Then
            txtNewValue.Text = TPMD.Matrix.ShopCaps(e.Column).ToString()
        ElseIf e.Column = -1 Then
            txtNewValue.Text = TPMD.Matrix.StoreCaps(e.Row).ToString()
        Else
            txtNewValue.Text = TPMD.Matrix.Prices(e.Row, e.Column).ToString()
        End If
        txtNewValue.SelectAll()
        txtNewValue.Focus()
    End Sub

    Private Sub btnChangeBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeBase.Click
        TPMD.Matrix.ChangeBase()
        If Not log_writer Is Nothing Then
            log_writer.Write(TPMD.Matrix.Dump())
        End If
        ' Stays off until a later click selects a non-base cell.
        btnChangeBase.Enabled = False
    End Sub

    ''' <summary>
    ''' Repeats base changes until no cell has a potential sum above its price; ties count as
    ''' optimal.
    ''' </summary>
    Private Sub btnTillTheEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTillTheEnd.Click
        Dim cell As Coord
        While True
            For store As Integer = 0 To TPMD.Matrix.StoresCount - 1
                For shop As Integer = 0 To TPMD.Matrix.ShopsCount - 1
                    If TPMD.Matrix.PotentialSum(store, shop) > TPMD.Matrix.Prices(store, shop) Then
                        TPMD.Matrix.ProposeBaseChange(store, shop, cell)
                        TPMD.Matrix.ChangeBase()
                        If Not log_writer Is Nothing Then
                            log_writer.Write(TPMD.Matrix.Dump())
                        End If
                        ' Restarts the scan from the first cell, because each base change can
                        ' alter every potential sum.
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
        ' Picking an existing file raises no overwrite prompt.
        d.OverwritePrompt = False
        If d.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        txtSave.Text = d.FileName
    End Sub

    Private Sub chkSave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSave.CheckedChanged
        txtSave.Enabled = chkSave.Checked
        btnSaveBrowse.Enabled = chkSave.Checked
    End Sub
End Class
