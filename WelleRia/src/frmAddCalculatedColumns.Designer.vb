<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddCalculatedColumns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddCalculatedColumns))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtDecimals = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtColumnName = New System.Windows.Forms.TextBox()
        Me.chkSaveAsValues = New System.Windows.Forms.CheckBox()
        Me.chkNameBasedOnFormula = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtRndTo = New System.Windows.Forms.TextBox()
        Me.cmbAccColumn = New System.Windows.Forms.ComboBox()
        Me.cmbAgeDate2 = New System.Windows.Forms.ComboBox()
        Me.cmbAgeDate1 = New System.Windows.Forms.ComboBox()
        Me.txtRndFrom = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdFalse = New System.Windows.Forms.Button()
        Me.cmdTrue = New System.Windows.Forms.Button()
        Me.cmdIf = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIfFalse = New System.Windows.Forms.TextBox()
        Me.txtIfTrue = New System.Windows.Forms.TextBox()
        Me.txtIf = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdFormula = New System.Windows.Forms.Button()
        Me.cmbRecent = New System.Windows.Forms.ComboBox()
        Me.txtCriteria = New System.Windows.Forms.TextBox()
        Me.radioRowNumber = New System.Windows.Forms.RadioButton()
        Me.radioCumulativeValue = New System.Windows.Forms.RadioButton()
        Me.radioDaysDifference = New System.Windows.Forms.RadioButton()
        Me.radioRandomNumber = New System.Windows.Forms.RadioButton()
        Me.radioConditionalValue = New System.Windows.Forms.RadioButton()
        Me.radioFormula = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtDecimals)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtColumnName)
        Me.GroupBox1.Controls.Add(Me.chkSaveAsValues)
        Me.GroupBox1.Controls.Add(Me.chkNameBasedOnFormula)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 81)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "New Column Properties"
        '
        'txtDecimals
        '
        Me.txtDecimals.Location = New System.Drawing.Point(117, 47)
        Me.txtDecimals.Name = "txtDecimals"
        Me.txtDecimals.Size = New System.Drawing.Size(58, 20)
        Me.txtDecimals.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Column Dec&imals:"
        '
        'txtColumnName
        '
        Me.txtColumnName.Location = New System.Drawing.Point(117, 21)
        Me.txtColumnName.Name = "txtColumnName"
        Me.txtColumnName.Size = New System.Drawing.Size(210, 20)
        Me.txtColumnName.TabIndex = 1
        Me.txtColumnName.Text = "Calculated Column"
        '
        'chkSaveAsValues
        '
        Me.chkSaveAsValues.AutoSize = True
        Me.chkSaveAsValues.Location = New System.Drawing.Point(349, 49)
        Me.chkSaveAsValues.Name = "chkSaveAsValues"
        Me.chkSaveAsValues.Size = New System.Drawing.Size(141, 17)
        Me.chkSaveAsValues.TabIndex = 5
        Me.chkSaveAsValues.Text = "&Save formulas as values"
        Me.chkSaveAsValues.UseVisualStyleBackColor = True
        '
        'chkNameBasedOnFormula
        '
        Me.chkNameBasedOnFormula.AutoSize = True
        Me.chkNameBasedOnFormula.Location = New System.Drawing.Point(349, 23)
        Me.chkNameBasedOnFormula.Name = "chkNameBasedOnFormula"
        Me.chkNameBasedOnFormula.Size = New System.Drawing.Size(203, 17)
        Me.chkNameBasedOnFormula.TabIndex = 2
        Me.chkNameBasedOnFormula.Text = "Name new columns &based on formula"
        Me.chkNameBasedOnFormula.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Column &Name:"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdAdd)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 444)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(8, 19)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(96, 28)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "&Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 399)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(8, 365)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(96, 28)
        Me.cmdSettings.TabIndex = 3
        Me.cmdSettings.Text = "Settin&gs"
        Me.cmdSettings.UseVisualStyleBackColor = True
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
        Me.cmdDone.Location = New System.Drawing.Point(8, 87)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 2
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        Me.cmdDone.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtRndTo)
        Me.GroupBox4.Controls.Add(Me.cmbAccColumn)
        Me.GroupBox4.Controls.Add(Me.cmbAgeDate2)
        Me.GroupBox4.Controls.Add(Me.cmbAgeDate1)
        Me.GroupBox4.Controls.Add(Me.txtRndFrom)
        Me.GroupBox4.Controls.Add(Me.GroupBox3)
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.radioRowNumber)
        Me.GroupBox4.Controls.Add(Me.radioCumulativeValue)
        Me.GroupBox4.Controls.Add(Me.radioDaysDifference)
        Me.GroupBox4.Controls.Add(Me.radioRandomNumber)
        Me.GroupBox4.Controls.Add(Me.radioConditionalValue)
        Me.GroupBox4.Controls.Add(Me.radioFormula)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 95)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(573, 357)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "New Column Type"
        '
        'txtRndTo
        '
        Me.txtRndTo.Location = New System.Drawing.Point(387, 251)
        Me.txtRndTo.Name = "txtRndTo"
        Me.txtRndTo.Size = New System.Drawing.Size(175, 20)
        Me.txtRndTo.TabIndex = 6
        '
        'cmbAccColumn
        '
        Me.cmbAccColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccColumn.FormattingEnabled = True
        Me.cmbAccColumn.Location = New System.Drawing.Point(201, 303)
        Me.cmbAccColumn.Name = "cmbAccColumn"
        Me.cmbAccColumn.Size = New System.Drawing.Size(175, 21)
        Me.cmbAccColumn.TabIndex = 11
        '
        'cmbAgeDate2
        '
        Me.cmbAgeDate2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgeDate2.FormattingEnabled = True
        Me.cmbAgeDate2.Location = New System.Drawing.Point(387, 277)
        Me.cmbAgeDate2.Name = "cmbAgeDate2"
        Me.cmbAgeDate2.Size = New System.Drawing.Size(175, 21)
        Me.cmbAgeDate2.TabIndex = 9
        '
        'cmbAgeDate1
        '
        Me.cmbAgeDate1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgeDate1.FormattingEnabled = True
        Me.cmbAgeDate1.Location = New System.Drawing.Point(201, 277)
        Me.cmbAgeDate1.Name = "cmbAgeDate1"
        Me.cmbAgeDate1.Size = New System.Drawing.Size(175, 21)
        Me.cmbAgeDate1.TabIndex = 8
        '
        'txtRndFrom
        '
        Me.txtRndFrom.Location = New System.Drawing.Point(201, 251)
        Me.txtRndFrom.Name = "txtRndFrom"
        Me.txtRndFrom.Size = New System.Drawing.Size(175, 20)
        Me.txtRndFrom.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdFalse)
        Me.GroupBox3.Controls.Add(Me.cmdTrue)
        Me.GroupBox3.Controls.Add(Me.cmdIf)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtIfFalse)
        Me.GroupBox3.Controls.Add(Me.txtIfTrue)
        Me.GroupBox3.Controls.Add(Me.txtIf)
        Me.GroupBox3.Location = New System.Drawing.Point(30, 144)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(532, 99)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'cmdFalse
        '
        Me.cmdFalse.Image = CType(resources.GetObject("cmdFalse.Image"), System.Drawing.Image)
        Me.cmdFalse.Location = New System.Drawing.Point(494, 65)
        Me.cmdFalse.Name = "cmdFalse"
        Me.cmdFalse.Size = New System.Drawing.Size(32, 24)
        Me.cmdFalse.TabIndex = 8
        Me.cmdFalse.UseVisualStyleBackColor = True
        '
        'cmdTrue
        '
        Me.cmdTrue.Image = CType(resources.GetObject("cmdTrue.Image"), System.Drawing.Image)
        Me.cmdTrue.Location = New System.Drawing.Point(494, 39)
        Me.cmdTrue.Name = "cmdTrue"
        Me.cmdTrue.Size = New System.Drawing.Size(32, 24)
        Me.cmdTrue.TabIndex = 5
        Me.cmdTrue.UseVisualStyleBackColor = True
        '
        'cmdIf
        '
        Me.cmdIf.Image = CType(resources.GetObject("cmdIf.Image"), System.Drawing.Image)
        Me.cmdIf.Location = New System.Drawing.Point(494, 13)
        Me.cmdIf.Name = "cmdIf"
        Me.cmdIf.Size = New System.Drawing.Size(32, 24)
        Me.cmdIf.TabIndex = 2
        Me.cmdIf.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 71)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Value If False:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Value If True:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Condition:"
        '
        'txtIfFalse
        '
        Me.txtIfFalse.Location = New System.Drawing.Point(116, 68)
        Me.txtIfFalse.Name = "txtIfFalse"
        Me.txtIfFalse.Size = New System.Drawing.Size(372, 20)
        Me.txtIfFalse.TabIndex = 7
        '
        'txtIfTrue
        '
        Me.txtIfTrue.Location = New System.Drawing.Point(116, 42)
        Me.txtIfTrue.Name = "txtIfTrue"
        Me.txtIfTrue.Size = New System.Drawing.Size(372, 20)
        Me.txtIfTrue.TabIndex = 4
        '
        'txtIf
        '
        Me.txtIf.Location = New System.Drawing.Point(116, 16)
        Me.txtIf.Name = "txtIf"
        Me.txtIf.Size = New System.Drawing.Size(372, 20)
        Me.txtIf.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdFormula)
        Me.GroupBox2.Controls.Add(Me.cmbRecent)
        Me.GroupBox2.Controls.Add(Me.txtCriteria)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 41)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(535, 75)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'cmdFormula
        '
        Me.cmdFormula.Image = CType(resources.GetObject("cmdFormula.Image"), System.Drawing.Image)
        Me.cmdFormula.Location = New System.Drawing.Point(497, 14)
        Me.cmdFormula.Name = "cmdFormula"
        Me.cmdFormula.Size = New System.Drawing.Size(32, 24)
        Me.cmdFormula.TabIndex = 1
        Me.cmdFormula.UseVisualStyleBackColor = True
        '
        'cmbRecent
        '
        Me.cmbRecent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecent.FormattingEnabled = True
        Me.cmbRecent.Location = New System.Drawing.Point(6, 44)
        Me.cmbRecent.Name = "cmbRecent"
        Me.cmbRecent.Size = New System.Drawing.Size(523, 21)
        Me.cmbRecent.TabIndex = 2
        '
        'txtCriteria
        '
        Me.txtCriteria.Location = New System.Drawing.Point(6, 17)
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.Size = New System.Drawing.Size(485, 20)
        Me.txtCriteria.TabIndex = 0
        '
        'radioRowNumber
        '
        Me.radioRowNumber.AutoSize = True
        Me.radioRowNumber.Location = New System.Drawing.Point(15, 331)
        Me.radioRowNumber.Name = "radioRowNumber"
        Me.radioRowNumber.Size = New System.Drawing.Size(57, 17)
        Me.radioRowNumber.TabIndex = 12
        Me.radioRowNumber.TabStop = True
        Me.radioRowNumber.Text = "&Row #"
        Me.radioRowNumber.UseVisualStyleBackColor = True
        '
        'radioCumulativeValue
        '
        Me.radioCumulativeValue.AutoSize = True
        Me.radioCumulativeValue.Location = New System.Drawing.Point(15, 305)
        Me.radioCumulativeValue.Name = "radioCumulativeValue"
        Me.radioCumulativeValue.Size = New System.Drawing.Size(121, 17)
        Me.radioCumulativeValue.TabIndex = 10
        Me.radioCumulativeValue.TabStop = True
        Me.radioCumulativeValue.Text = "Cumula&tive Value Of"
        Me.radioCumulativeValue.UseVisualStyleBackColor = True
        '
        'radioDaysDifference
        '
        Me.radioDaysDifference.AutoSize = True
        Me.radioDaysDifference.Location = New System.Drawing.Point(15, 278)
        Me.radioDaysDifference.Name = "radioDaysDifference"
        Me.radioDaysDifference.Size = New System.Drawing.Size(146, 17)
        Me.radioDaysDifference.TabIndex = 7
        Me.radioDaysDifference.TabStop = True
        Me.radioDaysDifference.Text = "Da&ys Difference Between"
        Me.radioDaysDifference.UseVisualStyleBackColor = True
        '
        'radioRandomNumber
        '
        Me.radioRandomNumber.AutoSize = True
        Me.radioRandomNumber.Location = New System.Drawing.Point(15, 252)
        Me.radioRandomNumber.Name = "radioRandomNumber"
        Me.radioRandomNumber.Size = New System.Drawing.Size(150, 17)
        Me.radioRandomNumber.TabIndex = 4
        Me.radioRandomNumber.TabStop = True
        Me.radioRandomNumber.Text = "Ra&ndom Number Between"
        Me.radioRandomNumber.UseVisualStyleBackColor = True
        '
        'radioConditionalValue
        '
        Me.radioConditionalValue.AutoSize = True
        Me.radioConditionalValue.Location = New System.Drawing.Point(15, 123)
        Me.radioConditionalValue.Name = "radioConditionalValue"
        Me.radioConditionalValue.Size = New System.Drawing.Size(107, 17)
        Me.radioConditionalValue.TabIndex = 2
        Me.radioConditionalValue.TabStop = True
        Me.radioConditionalValue.Text = "Conditional &Value"
        Me.radioConditionalValue.UseVisualStyleBackColor = True
        '
        'radioFormula
        '
        Me.radioFormula.AutoSize = True
        Me.radioFormula.Location = New System.Drawing.Point(15, 24)
        Me.radioFormula.Name = "radioFormula"
        Me.radioFormula.Size = New System.Drawing.Size(62, 17)
        Me.radioFormula.TabIndex = 0
        Me.radioFormula.TabStop = True
        Me.radioFormula.Text = "Formu&la"
        Me.radioFormula.UseVisualStyleBackColor = True
        '
        'frmAddCalculatedColumns
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(714, 461)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddCalculatedColumns"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Add Calculated Columns"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFalse As System.Windows.Forms.Button
    Friend WithEvents cmdTrue As System.Windows.Forms.Button
    Friend WithEvents cmdIf As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFormula As System.Windows.Forms.Button
    Friend WithEvents cmbRecent As System.Windows.Forms.ComboBox
    Public WithEvents txtColumnName As System.Windows.Forms.TextBox
    Public WithEvents chkSaveAsValues As System.Windows.Forms.CheckBox
    Public WithEvents chkNameBasedOnFormula As System.Windows.Forms.CheckBox
    Public WithEvents txtDecimals As System.Windows.Forms.TextBox
    Public WithEvents txtRndTo As System.Windows.Forms.TextBox
    Public WithEvents cmbAccColumn As System.Windows.Forms.ComboBox
    Public WithEvents cmbAgeDate2 As System.Windows.Forms.ComboBox
    Public WithEvents cmbAgeDate1 As System.Windows.Forms.ComboBox
    Public WithEvents txtRndFrom As System.Windows.Forms.TextBox
    Public WithEvents txtIfFalse As System.Windows.Forms.TextBox
    Public WithEvents txtIfTrue As System.Windows.Forms.TextBox
    Public WithEvents txtIf As System.Windows.Forms.TextBox
    Public WithEvents txtCriteria As System.Windows.Forms.TextBox
    Public WithEvents radioRowNumber As System.Windows.Forms.RadioButton
    Public WithEvents radioCumulativeValue As System.Windows.Forms.RadioButton
    Public WithEvents radioDaysDifference As System.Windows.Forms.RadioButton
    Public WithEvents radioRandomNumber As System.Windows.Forms.RadioButton
    Public WithEvents radioConditionalValue As System.Windows.Forms.RadioButton
    Public WithEvents radioFormula As System.Windows.Forms.RadioButton
End Class
