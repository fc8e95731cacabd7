<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWnd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtNewValue = New System.Windows.Forms.TextBox
        Me.btnNewValue = New System.Windows.Forms.Button
        Me.btnNWCorner = New System.Windows.Forms.Button
        Me.btnMinElement = New System.Windows.Forms.Button
        Me.btnResetBase = New System.Windows.Forms.Button
        Me.grpFindBase = New System.Windows.Forms.GroupBox
        Me.lblNewValue = New System.Windows.Forms.Label
        Me.lblNewMatrix = New System.Windows.Forms.Label
        Me.txtNewHeight = New System.Windows.Forms.TextBox
        Me.txtNewWidth = New System.Windows.Forms.TextBox
        Me.lblX = New System.Windows.Forms.Label
        Me.btnNewMatrix = New System.Windows.Forms.Button
        Me.btnChangeBase = New System.Windows.Forms.Button
        Me.btnRandomMatrix = New System.Windows.Forms.Button
        Me.btnOpenMatrix = New System.Windows.Forms.Button
        Me.grpSolve = New System.Windows.Forms.GroupBox
        Me.btnTillTheEnd = New System.Windows.Forms.Button
        Me.chkSave = New System.Windows.Forms.CheckBox
        Me.txtSave = New System.Windows.Forms.TextBox
        Me.btnSaveBrowse = New System.Windows.Forms.Button
        Me.TPMD = New LP_TruckDriver.TPMatrixDisplay()
        Me.grpFindBase.SuspendLayout()
        Me.grpSolve.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNewValue
        '
        Me.txtNewValue.Location = New System.Drawing.Point(129, 10)
        Me.txtNewValue.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNewValue.Name = "txtNewValue"
        Me.txtNewValue.Size = New System.Drawing.Size(68, 20)
        Me.txtNewValue.TabIndex = 0
        '
        'btnNewValue
        '
        Me.btnNewValue.Location = New System.Drawing.Point(201, 10)
        Me.btnNewValue.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNewValue.Name = "btnNewValue"
        Me.btnNewValue.Size = New System.Drawing.Size(79, 20)
        Me.btnNewValue.TabIndex = 2
        Me.btnNewValue.Text = "&Применить"
        Me.btnNewValue.UseVisualStyleBackColor = True
        '
        'btnNWCorner
        '
        Me.btnNWCorner.Location = New System.Drawing.Point(18, 19)
        Me.btnNWCorner.Name = "btnNWCorner"
        Me.btnNWCorner.Size = New System.Drawing.Size(207, 23)
        Me.btnNWCorner.TabIndex = 0
        Me.btnNWCorner.Text = "Методом &северо-западного угла"
        Me.btnNWCorner.UseVisualStyleBackColor = True
        '
        'btnMinElement
        '
        Me.btnMinElement.Location = New System.Drawing.Point(18, 48)
        Me.btnMinElement.Name = "btnMinElement"
        Me.btnMinElement.Size = New System.Drawing.Size(207, 23)
        Me.btnMinElement.TabIndex = 1
        Me.btnMinElement.Text = "Методом &минимального элемента"
        Me.btnMinElement.UseVisualStyleBackColor = True
        '
        'btnResetBase
        '
        Me.btnResetBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetBase.Enabled = False
        Me.btnResetBase.Location = New System.Drawing.Point(349, 137)
        Me.btnResetBase.Name = "btnResetBase"
        Me.btnResetBase.Size = New System.Drawing.Size(142, 23)
        Me.btnResetBase.TabIndex = 4
        Me.btnResetBase.Text = "&Сбросить базу"
        Me.btnResetBase.UseVisualStyleBackColor = True
        '
        'grpFindBase
        '
        Me.grpFindBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFindBase.Controls.Add(Me.btnNWCorner)
        Me.grpFindBase.Controls.Add(Me.btnMinElement)
        Me.grpFindBase.Location = New System.Drawing.Point(295, 53)
        Me.grpFindBase.Name = "grpFindBase"
        Me.grpFindBase.Size = New System.Drawing.Size(252, 78)
        Me.grpFindBase.TabIndex = 3
        Me.grpFindBase.TabStop = False
        Me.grpFindBase.Text = "Найти начальную базу"
        '
        'lblNewValue
        '
        Me.lblNewValue.AutoSize = True
        Me.lblNewValue.Location = New System.Drawing.Point(35, 13)
        Me.lblNewValue.Name = "lblNewValue"
        Me.lblNewValue.Size = New System.Drawing.Size(89, 13)
        Me.lblNewValue.TabIndex = 5
        Me.lblNewValue.Text = "Новое значение"
        Me.lblNewValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNewMatrix
        '
        Me.lblNewMatrix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNewMatrix.AutoSize = True
        Me.lblNewMatrix.Location = New System.Drawing.Point(292, 13)
        Me.lblNewMatrix.Name = "lblNewMatrix"
        Me.lblNewMatrix.Size = New System.Drawing.Size(85, 13)
        Me.lblNewMatrix.TabIndex = 6
        Me.lblNewMatrix.Text = "Новая матрица"
        '
        'txtNewHeight
        '
        Me.txtNewHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewHeight.Location = New System.Drawing.Point(383, 9)
        Me.txtNewHeight.Name = "txtNewHeight"
        Me.txtNewHeight.Size = New System.Drawing.Size(21, 20)
        Me.txtNewHeight.TabIndex = 1
        Me.txtNewHeight.Text = "5"
        '
        'txtNewWidth
        '
        Me.txtNewWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewWidth.Location = New System.Drawing.Point(435, 10)
        Me.txtNewWidth.Name = "txtNewWidth"
        Me.txtNewWidth.Size = New System.Drawing.Size(21, 20)
        Me.txtNewWidth.TabIndex = 2
        Me.txtNewWidth.Text = "5"
        '
        'lblX
        '
        Me.lblX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(410, 12)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(19, 13)
        Me.lblX.TabIndex = 8
        Me.lblX.Text = "на"
        Me.lblX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNewMatrix
        '
        Me.btnNewMatrix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewMatrix.Location = New System.Drawing.Point(462, 8)
        Me.btnNewMatrix.Name = "btnNewMatrix"
        Me.btnNewMatrix.Size = New System.Drawing.Size(22, 23)
        Me.btnNewMatrix.TabIndex = 9
        Me.btnNewMatrix.Text = "0"
        Me.btnNewMatrix.UseVisualStyleBackColor = True
        '
        'btnChangeBase
        '
        Me.btnChangeBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeBase.Location = New System.Drawing.Point(54, 22)
        Me.btnChangeBase.Name = "btnChangeBase"
        Me.btnChangeBase.Size = New System.Drawing.Size(142, 23)
        Me.btnChangeBase.TabIndex = 10
        Me.btnChangeBase.Text = "&Изменить базу"
        Me.btnChangeBase.UseVisualStyleBackColor = True
        '
        'btnRandomMatrix
        '
        Me.btnRandomMatrix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRandomMatrix.Location = New System.Drawing.Point(490, 8)
        Me.btnRandomMatrix.Name = "btnRandomMatrix"
        Me.btnRandomMatrix.Size = New System.Drawing.Size(22, 23)
        Me.btnRandomMatrix.TabIndex = 9
        Me.btnRandomMatrix.Text = "~"
        Me.btnRandomMatrix.UseVisualStyleBackColor = True
        '
        'btnOpenMatrix
        '
        Me.btnOpenMatrix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenMatrix.Location = New System.Drawing.Point(518, 7)
        Me.btnOpenMatrix.Name = "btnOpenMatrix"
        Me.btnOpenMatrix.Size = New System.Drawing.Size(29, 23)
        Me.btnOpenMatrix.TabIndex = 9
        Me.btnOpenMatrix.Text = "..."
        Me.btnOpenMatrix.UseVisualStyleBackColor = True
        '
        'grpSolve
        '
        Me.grpSolve.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSolve.Controls.Add(Me.btnTillTheEnd)
        Me.grpSolve.Controls.Add(Me.btnChangeBase)
        Me.grpSolve.Location = New System.Drawing.Point(295, 170)
        Me.grpSolve.Name = "grpSolve"
        Me.grpSolve.Size = New System.Drawing.Size(252, 80)
        Me.grpSolve.TabIndex = 11
        Me.grpSolve.TabStop = False
        Me.grpSolve.Text = "Решить задачу"
        '
        'btnTillTheEnd
        '
        Me.btnTillTheEnd.Enabled = False
        Me.btnTillTheEnd.Location = New System.Drawing.Point(54, 51)
        Me.btnTillTheEnd.Name = "btnTillTheEnd"
        Me.btnTillTheEnd.Size = New System.Drawing.Size(142, 23)
        Me.btnTillTheEnd.TabIndex = 11
        Me.btnTillTheEnd.Text = "&До победного конца"
        Me.btnTillTheEnd.UseVisualStyleBackColor = True
        '
        'chkSave
        '
        Me.chkSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSave.AutoSize = True
        Me.chkSave.Location = New System.Drawing.Point(295, 256)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(127, 17)
        Me.chkSave.TabIndex = 12
        Me.chkSave.Text = "Сохранить расчёты:"
        Me.chkSave.UseVisualStyleBackColor = True
        '
        'txtSave
        '
        Me.txtSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSave.Enabled = False
        Me.txtSave.Location = New System.Drawing.Point(426, 254)
        Me.txtSave.Name = "txtSave"
        Me.txtSave.Size = New System.Drawing.Size(84, 20)
        Me.txtSave.TabIndex = 13
        '
        'btnSaveBrowse
        '
        Me.btnSaveBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveBrowse.Enabled = False
        Me.btnSaveBrowse.Location = New System.Drawing.Point(516, 252)
        Me.btnSaveBrowse.Name = "btnSaveBrowse"
        Me.btnSaveBrowse.Size = New System.Drawing.Size(31, 23)
        Me.btnSaveBrowse.TabIndex = 14
        Me.btnSaveBrowse.Text = "..."
        Me.btnSaveBrowse.UseVisualStyleBackColor = True
        '
        'TPMD
        '
        Me.TPMD.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TPMD.Location = New System.Drawing.Point(38, 54)
        Me.TPMD.Name = "TPMD"
        Me.TPMD.Size = New System.Drawing.Size(251, 201)
        Me.TPMD.TabIndex = 0
        Me.TPMD.TabStop = False
        Me.TPMD.Text = "TransportProblemMatrix1"
        '
        'MainWnd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 290)
        Me.Controls.Add(Me.btnSaveBrowse)
        Me.Controls.Add(Me.txtSave)
        Me.Controls.Add(Me.chkSave)
        Me.Controls.Add(Me.grpSolve)
        Me.Controls.Add(Me.btnOpenMatrix)
        Me.Controls.Add(Me.btnRandomMatrix)
        Me.Controls.Add(Me.btnNewMatrix)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.txtNewWidth)
        Me.Controls.Add(Me.txtNewHeight)
        Me.Controls.Add(Me.lblNewMatrix)
        Me.Controls.Add(Me.lblNewValue)
        Me.Controls.Add(Me.grpFindBase)
        Me.Controls.Add(Me.btnResetBase)
        Me.Controls.Add(Me.btnNewValue)
        Me.Controls.Add(Me.txtNewValue)
        Me.Controls.Add(Me.TPMD)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainWnd"
        Me.Text = "Решение транспортной задачи. Автор: Петров Иван, группа 8212."
        Me.grpFindBase.ResumeLayout(False)
        Me.grpSolve.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TPMD As LP_TruckDriver.TPMatrixDisplay
    Friend WithEvents txtNewValue As System.Windows.Forms.TextBox
    Friend WithEvents btnNewValue As System.Windows.Forms.Button
    Friend WithEvents btnNWCorner As System.Windows.Forms.Button
    Friend WithEvents btnMinElement As System.Windows.Forms.Button
    Friend WithEvents btnResetBase As System.Windows.Forms.Button
    Friend WithEvents grpFindBase As System.Windows.Forms.GroupBox
    Friend WithEvents lblNewValue As System.Windows.Forms.Label
    Friend WithEvents lblNewMatrix As System.Windows.Forms.Label
    Friend WithEvents txtNewHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtNewWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents btnNewMatrix As System.Windows.Forms.Button
    Friend WithEvents btnChangeBase As System.Windows.Forms.Button
    Friend WithEvents btnRandomMatrix As System.Windows.Forms.Button
    Friend WithEvents btnOpenMatrix As System.Windows.Forms.Button
    Friend WithEvents grpSolve As System.Windows.Forms.GroupBox
    Friend WithEvents btnTillTheEnd As System.Windows.Forms.Button
    Friend WithEvents chkSave As System.Windows.Forms.CheckBox
    Friend WithEvents txtSave As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveBrowse As System.Windows.Forms.Button
End Class
