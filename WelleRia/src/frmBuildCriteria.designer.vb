<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBuildCriteria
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBuildCriteria))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstColumns = New System.Windows.Forms.ListBox()
        Me.chkUseTableNomenclature = New System.Windows.Forms.CheckBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdExcelHelp = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lstFunctions = New System.Windows.Forms.ListBox()
        Me.cmbFunctionTypes = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtExcelExpr = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtExpr = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Controls.Add(Me.chkUseTableNomenclature)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(201, 284)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Columns"
        '
        'lstColumns
        '
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(11, 21)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(179, 225)
        Me.lstColumns.TabIndex = 0
        '
        'chkUseTableNomenclature
        '
        Me.chkUseTableNomenclature.AutoSize = True
        Me.chkUseTableNomenclature.Location = New System.Drawing.Point(11, 256)
        Me.chkUseTableNomenclature.Name = "chkUseTableNomenclature"
        Me.chkUseTableNomenclature.Size = New System.Drawing.Size(144, 17)
        Me.chkUseTableNomenclature.TabIndex = 1
        Me.chkUseTableNomenclature.Text = "Use &Table Nomenclature"
        Me.chkUseTableNomenclature.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdExcelHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(691, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 284)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdExcelHelp
        '
        Me.cmdExcelHelp.Location = New System.Drawing.Point(8, 208)
        Me.cmdExcelHelp.Name = "cmdExcelHelp"
        Me.cmdExcelHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdExcelHelp.TabIndex = 2
        Me.cmdExcelHelp.Text = "E&xcel Help"
        Me.cmdExcelHelp.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 242)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(8, 53)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button19)
        Me.GroupBox3.Controls.Add(Me.Button20)
        Me.GroupBox3.Controls.Add(Me.Button21)
        Me.GroupBox3.Controls.Add(Me.Button22)
        Me.GroupBox3.Controls.Add(Me.Button23)
        Me.GroupBox3.Controls.Add(Me.Button24)
        Me.GroupBox3.Controls.Add(Me.Button13)
        Me.GroupBox3.Controls.Add(Me.Button14)
        Me.GroupBox3.Controls.Add(Me.Button15)
        Me.GroupBox3.Controls.Add(Me.Button17)
        Me.GroupBox3.Controls.Add(Me.Button18)
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Controls.Add(Me.Button8)
        Me.GroupBox3.Controls.Add(Me.Button9)
        Me.GroupBox3.Controls.Add(Me.Button11)
        Me.GroupBox3.Controls.Add(Me.Button12)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(219, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(259, 179)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(216, 135)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(36, 32)
        Me.Button19.TabIndex = 20
        Me.Button19.Text = "Rng"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(174, 135)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(36, 32)
        Me.Button20.TabIndex = 19
        Me.Button20.Text = "."
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(132, 135)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(36, 32)
        Me.Button21.TabIndex = 18
        Me.Button21.Text = "0"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(90, 135)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(36, 32)
        Me.Button22.TabIndex = 17
        Me.Button22.Text = """"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(48, 135)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(36, 32)
        Me.Button23.TabIndex = 16
        Me.Button23.Text = "&&"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(6, 135)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(36, 32)
        Me.Button24.TabIndex = 15
        Me.Button24.Text = "+"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(216, 97)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(36, 32)
        Me.Button13.TabIndex = 14
        Me.Button13.Text = "3"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(174, 97)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(36, 32)
        Me.Button14.TabIndex = 13
        Me.Button14.Text = "2"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(132, 97)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(36, 32)
        Me.Button15.TabIndex = 12
        Me.Button15.Text = "1"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(48, 97)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(36, 32)
        Me.Button17.TabIndex = 11
        Me.Button17.Text = ")"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(6, 97)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(36, 32)
        Me.Button18.TabIndex = 10
        Me.Button18.Text = "-"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(216, 59)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(36, 32)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "6"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(174, 59)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(36, 32)
        Me.Button8.TabIndex = 8
        Me.Button8.Text = "5"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(132, 59)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(36, 32)
        Me.Button9.TabIndex = 7
        Me.Button9.Text = "4"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(48, 59)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(36, 32)
        Me.Button11.TabIndex = 6
        Me.Button11.Text = "("
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(6, 59)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(36, 32)
        Me.Button12.TabIndex = 5
        Me.Button12.Text = "*"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(216, 21)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(36, 32)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "9"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(174, 21)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(36, 32)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "8"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(132, 21)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(36, 32)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "7"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(48, 21)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(36, 32)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "^"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 21)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(36, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "/"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lstFunctions)
        Me.GroupBox4.Controls.Add(Me.cmbFunctionTypes)
        Me.GroupBox4.Location = New System.Drawing.Point(484, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(201, 284)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Functions"
        '
        'lstFunctions
        '
        Me.lstFunctions.FormattingEnabled = True
        Me.lstFunctions.Location = New System.Drawing.Point(11, 45)
        Me.lstFunctions.Name = "lstFunctions"
        Me.lstFunctions.Size = New System.Drawing.Size(181, 225)
        Me.lstFunctions.TabIndex = 1
        '
        'cmbFunctionTypes
        '
        Me.cmbFunctionTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFunctionTypes.FormattingEnabled = True
        Me.cmbFunctionTypes.Location = New System.Drawing.Point(9, 17)
        Me.cmbFunctionTypes.Name = "cmbFunctionTypes"
        Me.cmbFunctionTypes.Size = New System.Drawing.Size(183, 21)
        Me.cmbFunctionTypes.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button28)
        Me.GroupBox5.Controls.Add(Me.Button31)
        Me.GroupBox5.Controls.Add(Me.Button32)
        Me.GroupBox5.Controls.Add(Me.Button33)
        Me.GroupBox5.Controls.Add(Me.Button3)
        Me.GroupBox5.Controls.Add(Me.Button10)
        Me.GroupBox5.Controls.Add(Me.Button25)
        Me.GroupBox5.Controls.Add(Me.Button26)
        Me.GroupBox5.Controls.Add(Me.Button27)
        Me.GroupBox5.Location = New System.Drawing.Point(219, 193)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(259, 99)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(216, 57)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(36, 32)
        Me.Button28.TabIndex = 8
        Me.Button28.Text = "Not"
        Me.Button28.UseVisualStyleBackColor = True
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(90, 57)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(36, 32)
        Me.Button31.TabIndex = 7
        Me.Button31.Text = "<"
        Me.Button31.UseVisualStyleBackColor = True
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(48, 57)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(36, 32)
        Me.Button32.TabIndex = 6
        Me.Button32.Text = "<="
        Me.Button32.UseVisualStyleBackColor = True
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(6, 57)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(36, 32)
        Me.Button33.TabIndex = 5
        Me.Button33.Text = "<>"
        Me.Button33.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(216, 19)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(36, 32)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Or"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(174, 19)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(36, 32)
        Me.Button10.TabIndex = 3
        Me.Button10.Text = "And"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(90, 19)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(36, 32)
        Me.Button25.TabIndex = 2
        Me.Button25.Text = ">"
        Me.Button25.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(48, 19)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(36, 32)
        Me.Button26.TabIndex = 1
        Me.Button26.Text = ">="
        Me.Button26.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(6, 19)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(36, 32)
        Me.Button27.TabIndex = 0
        Me.Button27.Text = "="
        Me.Button27.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtExcelExpr)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 432)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(790, 110)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Resulting Excel Formula"
        '
        'txtExcelExpr
        '
        Me.txtExcelExpr.Location = New System.Drawing.Point(11, 22)
        Me.txtExcelExpr.Multiline = True
        Me.txtExcelExpr.Name = "txtExcelExpr"
        Me.txtExcelExpr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExcelExpr.Size = New System.Drawing.Size(772, 75)
        Me.txtExcelExpr.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdLoad)
        Me.GroupBox2.Controls.Add(Me.cmdSave)
        Me.GroupBox2.Controls.Add(Me.cmdClear)
        Me.GroupBox2.Controls.Add(Me.txtExpr)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 298)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(790, 128)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Formula"
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(483, 88)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(96, 28)
        Me.cmdLoad.TabIndex = 1
        Me.cmdLoad.Text = "&Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(585, 88)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(96, 28)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(687, 88)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(96, 28)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "C&lear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'txtExpr
        '
        Me.txtExpr.Location = New System.Drawing.Point(11, 19)
        Me.txtExpr.Multiline = True
        Me.txtExpr.Name = "txtExpr"
        Me.txtExpr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExpr.Size = New System.Drawing.Size(772, 61)
        Me.txtExpr.TabIndex = 0
        '
        'OpenFileDialog1
        '
        '
        'frmBuildCriteria
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(812, 552)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBuildCriteria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Criteria Builder"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lstFunctions As System.Windows.Forms.ListBox
    Friend WithEvents cmbFunctionTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents cmdExcelHelp As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents lstColumns As System.Windows.Forms.ListBox
    Public WithEvents chkUseTableNomenclature As System.Windows.Forms.CheckBox
    Public WithEvents txtExcelExpr As System.Windows.Forms.TextBox
    Public WithEvents txtExpr As System.Windows.Forms.TextBox
End Class
