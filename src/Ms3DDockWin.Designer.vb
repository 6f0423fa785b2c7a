<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ms3DDockWin
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnApply = New System.Windows.Forms.Button
        Me.tbxFactor = New System.Windows.Forms.TextBox
        Me.lblFactor = New System.Windows.Forms.Label
        Me.cboTo = New System.Windows.Forms.ComboBox
        Me.lblToUnits = New System.Windows.Forms.Label
        Me.lblFromUnits = New System.Windows.Forms.Label
        Me.lblUnitCalulator = New System.Windows.Forms.Label
        Me.cbxSelected = New System.Windows.Forms.CheckBox
        Me.cbxIgnoreGaps = New System.Windows.Forms.CheckBox
        Me.tbxOffset = New System.Windows.Forms.TextBox
        Me.lblOffset = New System.Windows.Forms.Label
        Me.tbxMultiply = New System.Windows.Forms.TextBox
        Me.lblLayers = New System.Windows.Forms.Label
        Me.cboLayers = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbxFromUnits = New System.Windows.Forms.TextBox
        Me.gbxMultiply = New System.Windows.Forms.GroupBox
        Me.btnUseFactor = New System.Windows.Forms.Button
        Me.cbxWDir = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rb2D = New System.Windows.Forms.RadioButton
        Me.rb3D = New System.Windows.Forms.RadioButton
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxMultiply.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(6, 323)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 59
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        Me.btnApply.Visible = False
        '
        'tbxFactor
        '
        Me.tbxFactor.Location = New System.Drawing.Point(61, 100)
        Me.tbxFactor.Name = "tbxFactor"
        Me.tbxFactor.ReadOnly = True
        Me.tbxFactor.Size = New System.Drawing.Size(156, 20)
        Me.tbxFactor.TabIndex = 58
        Me.tbxFactor.Text = "1"
        Me.tbxFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbxFactor.Visible = False
        '
        'lblFactor
        '
        Me.lblFactor.AutoSize = True
        Me.lblFactor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFactor.Location = New System.Drawing.Point(6, 105)
        Me.lblFactor.Name = "lblFactor"
        Me.lblFactor.Size = New System.Drawing.Size(40, 13)
        Me.lblFactor.TabIndex = 57
        Me.lblFactor.Text = "Factor:"
        Me.lblFactor.Visible = False
        '
        'cboTo
        '
        Me.cboTo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboTo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboTo.FormattingEnabled = True
        Me.cboTo.Location = New System.Drawing.Point(61, 82)
        Me.cboTo.Name = "cboTo"
        Me.cboTo.Size = New System.Drawing.Size(156, 21)
        Me.cboTo.Sorted = True
        Me.cboTo.TabIndex = 56
        Me.cboTo.Visible = False
        '
        'lblToUnits
        '
        Me.lblToUnits.AutoSize = True
        Me.lblToUnits.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblToUnits.Location = New System.Drawing.Point(6, 83)
        Me.lblToUnits.Name = "lblToUnits"
        Me.lblToUnits.Size = New System.Drawing.Size(23, 13)
        Me.lblToUnits.TabIndex = 55
        Me.lblToUnits.Text = "To:"
        Me.lblToUnits.Visible = False
        '
        'lblFromUnits
        '
        Me.lblFromUnits.AutoSize = True
        Me.lblFromUnits.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFromUnits.Location = New System.Drawing.Point(6, 61)
        Me.lblFromUnits.Name = "lblFromUnits"
        Me.lblFromUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblFromUnits.TabIndex = 54
        Me.lblFromUnits.Text = "From:"
        Me.lblFromUnits.Visible = False
        '
        'lblUnitCalulator
        '
        Me.lblUnitCalulator.AutoSize = True
        Me.lblUnitCalulator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUnitCalulator.Location = New System.Drawing.Point(6, 44)
        Me.lblUnitCalulator.Name = "lblUnitCalulator"
        Me.lblUnitCalulator.Size = New System.Drawing.Size(176, 13)
        Me.lblUnitCalulator.TabIndex = 53
        Me.lblUnitCalulator.Text = "Unit Conversion Multiplier Calculator"
        Me.lblUnitCalulator.Visible = False
        '
        'cbxSelected
        '
        Me.cbxSelected.AutoSize = True
        Me.cbxSelected.Checked = True
        Me.cbxSelected.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxSelected.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbxSelected.Location = New System.Drawing.Point(6, 300)
        Me.cbxSelected.Name = "cbxSelected"
        Me.cbxSelected.Size = New System.Drawing.Size(136, 17)
        Me.cbxSelected.TabIndex = 52
        Me.cbxSelected.Text = "Selected Features Only"
        Me.cbxSelected.UseVisualStyleBackColor = True
        Me.cbxSelected.Visible = False
        '
        'cbxIgnoreGaps
        '
        Me.cbxIgnoreGaps.AutoSize = True
        Me.cbxIgnoreGaps.Checked = True
        Me.cbxIgnoreGaps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxIgnoreGaps.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbxIgnoreGaps.Location = New System.Drawing.Point(6, 254)
        Me.cbxIgnoreGaps.Name = "cbxIgnoreGaps"
        Me.cbxIgnoreGaps.Size = New System.Drawing.Size(84, 17)
        Me.cbxIgnoreGaps.TabIndex = 51
        Me.cbxIgnoreGaps.Text = "Ignore Gaps"
        Me.cbxIgnoreGaps.UseVisualStyleBackColor = True
        Me.cbxIgnoreGaps.Visible = False
        '
        'tbxOffset
        '
        Me.tbxOffset.Location = New System.Drawing.Point(6, 230)
        Me.tbxOffset.Name = "tbxOffset"
        Me.tbxOffset.Size = New System.Drawing.Size(135, 20)
        Me.tbxOffset.TabIndex = 50
        Me.tbxOffset.Text = "0"
        Me.tbxOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbxOffset.Visible = False
        '
        'lblOffset
        '
        Me.lblOffset.AutoSize = True
        Me.lblOffset.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOffset.Location = New System.Drawing.Point(6, 211)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(79, 13)
        Me.lblOffset.TabIndex = 49
        Me.lblOffset.Text = "Measure Offset"
        Me.lblOffset.Visible = False
        '
        'tbxMultiply
        '
        Me.tbxMultiply.Location = New System.Drawing.Point(6, 19)
        Me.tbxMultiply.Name = "tbxMultiply"
        Me.tbxMultiply.Size = New System.Drawing.Size(135, 20)
        Me.tbxMultiply.TabIndex = 48
        Me.tbxMultiply.Text = "1"
        Me.tbxMultiply.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbxMultiply.Visible = False
        '
        'lblLayers
        '
        Me.lblLayers.AutoSize = True
        Me.lblLayers.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLayers.Location = New System.Drawing.Point(3, 25)
        Me.lblLayers.Name = "lblLayers"
        Me.lblLayers.Size = New System.Drawing.Size(171, 13)
        Me.lblLayers.TabIndex = 46
        Me.lblLayers.Text = "Z and M Enabled Projected Layers"
        Me.lblLayers.Visible = False
        '
        'cboLayers
        '
        Me.cboLayers.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboLayers.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboLayers.FormattingEnabled = True
        Me.cboLayers.Location = New System.Drawing.Point(3, 44)
        Me.cboLayers.Name = "cboLayers"
        Me.cboLayers.Size = New System.Drawing.Size(248, 21)
        Me.cboLayers.TabIndex = 45
        Me.cboLayers.Visible = False
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.label1.Location = New System.Drawing.Point(4, 25)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(142, 13)
        Me.label1.TabIndex = 44
        Me.label1.Text = "Extension has been disabled"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'tbxFromUnits
        '
        Me.tbxFromUnits.Location = New System.Drawing.Point(61, 61)
        Me.tbxFromUnits.Name = "tbxFromUnits"
        Me.tbxFromUnits.ReadOnly = True
        Me.tbxFromUnits.Size = New System.Drawing.Size(156, 20)
        Me.tbxFromUnits.TabIndex = 60
        Me.tbxFromUnits.Visible = False
        '
        'gbxMultiply
        '
        Me.gbxMultiply.Controls.Add(Me.btnUseFactor)
        Me.gbxMultiply.Controls.Add(Me.tbxFromUnits)
        Me.gbxMultiply.Controls.Add(Me.tbxMultiply)
        Me.gbxMultiply.Controls.Add(Me.lblUnitCalulator)
        Me.gbxMultiply.Controls.Add(Me.tbxFactor)
        Me.gbxMultiply.Controls.Add(Me.lblFromUnits)
        Me.gbxMultiply.Controls.Add(Me.lblFactor)
        Me.gbxMultiply.Controls.Add(Me.lblToUnits)
        Me.gbxMultiply.Controls.Add(Me.cboTo)
        Me.gbxMultiply.Location = New System.Drawing.Point(0, 71)
        Me.gbxMultiply.Name = "gbxMultiply"
        Me.gbxMultiply.Size = New System.Drawing.Size(251, 128)
        Me.gbxMultiply.TabIndex = 61
        Me.gbxMultiply.TabStop = False
        Me.gbxMultiply.Text = "Measure Multiplier"
        '
        'btnUseFactor
        '
        Me.btnUseFactor.Location = New System.Drawing.Point(148, 19)
        Me.btnUseFactor.Name = "btnUseFactor"
        Me.btnUseFactor.Size = New System.Drawing.Size(75, 23)
        Me.btnUseFactor.TabIndex = 61
        Me.btnUseFactor.Text = "Use Factor"
        Me.btnUseFactor.UseVisualStyleBackColor = True
        '
        'cbxWDir
        '
        Me.cbxWDir.AutoSize = True
        Me.cbxWDir.Checked = True
        Me.cbxWDir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxWDir.Location = New System.Drawing.Point(6, 277)
        Me.cbxWDir.Name = "cbxWDir"
        Me.cbxWDir.Size = New System.Drawing.Size(175, 17)
        Me.cbxWDir.TabIndex = 62
        Me.cbxWDir.Text = "Increase With Digitied Direction"
        Me.cbxWDir.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rb2D)
        Me.Panel1.Controls.Add(Me.rb3D)
        Me.Panel1.Location = New System.Drawing.Point(4, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(266, 22)
        Me.Panel1.TabIndex = 63
        '
        'rb2D
        '
        Me.rb2D.AutoSize = True
        Me.rb2D.Location = New System.Drawing.Point(111, 2)
        Me.rb2D.Name = "rb2D"
        Me.rb2D.Size = New System.Drawing.Size(80, 17)
        Me.rb2D.TabIndex = 1
        Me.rb2D.TabStop = True
        Me.rb2D.Text = "2D Lengths"
        Me.rb2D.UseVisualStyleBackColor = True
        '
        'rb3D
        '
        Me.rb3D.AutoSize = True
        Me.rb3D.Checked = True
        Me.rb3D.Location = New System.Drawing.Point(5, 2)
        Me.rb3D.Name = "rb3D"
        Me.rb3D.Size = New System.Drawing.Size(80, 17)
        Me.rb3D.TabIndex = 0
        Me.rb3D.TabStop = True
        Me.rb3D.Text = "3D Lengths"
        Me.rb3D.UseVisualStyleBackColor = True
        '
        'Ms3DDockWin
        '
        Me.AutoScroll = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cbxWDir)
        Me.Controls.Add(Me.gbxMultiply)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.cbxSelected)
        Me.Controls.Add(Me.cbxIgnoreGaps)
        Me.Controls.Add(Me.tbxOffset)
        Me.Controls.Add(Me.lblOffset)
        Me.Controls.Add(Me.lblLayers)
        Me.Controls.Add(Me.cboLayers)
        Me.Controls.Add(Me.label1)
        Me.Name = "Ms3DDockWin"
        Me.Size = New System.Drawing.Size(273, 362)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxMultiply.ResumeLayout(False)
        Me.gbxMultiply.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents tbxFactor As System.Windows.Forms.TextBox
    Friend WithEvents lblFactor As System.Windows.Forms.Label
    Friend WithEvents cboTo As System.Windows.Forms.ComboBox
    Friend WithEvents lblToUnits As System.Windows.Forms.Label
    Friend WithEvents lblFromUnits As System.Windows.Forms.Label
    Friend WithEvents lblUnitCalulator As System.Windows.Forms.Label
    Friend WithEvents cbxSelected As System.Windows.Forms.CheckBox
    Friend WithEvents cbxIgnoreGaps As System.Windows.Forms.CheckBox
    Friend WithEvents tbxOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents tbxMultiply As System.Windows.Forms.TextBox
    Friend WithEvents lblLayers As System.Windows.Forms.Label
    Friend WithEvents cboLayers As System.Windows.Forms.ComboBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbxFromUnits As System.Windows.Forms.TextBox
    Friend WithEvents gbxMultiply As System.Windows.Forms.GroupBox
    Friend WithEvents btnUseFactor As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rb2D As System.Windows.Forms.RadioButton
    Friend WithEvents rb3D As System.Windows.Forms.RadioButton
    Friend WithEvents cbxWDir As System.Windows.Forms.CheckBox

End Class
