Namespace Forms
Partial Class OptionsForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Me.generalGroupBox = New System.Windows.Forms.GroupBox()
		Me.nudNumberOfThreads = New System.Windows.Forms.NumericUpDown()
		Me.comboTransformType = New System.Windows.Forms.ComboBox()
		Me.label17 = New System.Windows.Forms.Label()
		Me.label5 = New System.Windows.Forms.Label()
		Me.label4 = New System.Windows.Forms.Label()
		Me.cboxUseTracking = New System.Windows.Forms.CheckBox()
		Me.comboRecSpeeds = New System.Windows.Forms.ComboBox()
		Me.label3 = New System.Windows.Forms.Label()
		Me.cboxMaskEnhancement = New System.Windows.Forms.CheckBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.matchingThresholdUpDown = New System.Windows.Forms.NumericUpDown()
		Me.label1 = New System.Windows.Forms.Label()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.genThresholdUpDown = New System.Windows.Forms.NumericUpDown()
		Me.label8 = New System.Windows.Forms.Label()
		Me.label9 = New System.Windows.Forms.Label()
		Me.autoGenThresholdBox = New System.Windows.Forms.CheckBox()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.btnInactiveShapeColor = New System.Windows.Forms.Button()
		Me.label11 = New System.Windows.Forms.Label()
		Me.btnActiveShapeColor = New System.Windows.Forms.Button()
		Me.label10 = New System.Windows.Forms.Label()
		Me.colorDialog1 = New System.Windows.Forms.ColorDialog()
		Me.btnOk = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.btnReset = New System.Windows.Forms.Button()
		Me.groupBox3 = New System.Windows.Forms.GroupBox()
		Me.chbLrnUseColorInfo = New System.Windows.Forms.CheckBox()
		Me.nudLrnImageRescaleFactor = New System.Windows.Forms.NumericUpDown()
		Me.label13 = New System.Windows.Forms.Label()
		Me.nudLrnShapeScalingLevel = New System.Windows.Forms.NumericUpDown()
		Me.label12 = New System.Windows.Forms.Label()
		Me.comboLrnFeatureType = New System.Windows.Forms.ComboBox()
		Me.label7 = New System.Windows.Forms.Label()
		Me.comboLearningModes = New System.Windows.Forms.ComboBox()
		Me.label6 = New System.Windows.Forms.Label()
		Me.groupBox4 = New System.Windows.Forms.GroupBox()
		Me.chbRecUseColorInfo = New System.Windows.Forms.CheckBox()
		Me.nudRecPeriod = New System.Windows.Forms.NumericUpDown()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.nudRecImageRescaleFactor = New System.Windows.Forms.NumericUpDown()
		Me.label14 = New System.Windows.Forms.Label()
		Me.nudRecShapeScalingLevel = New System.Windows.Forms.NumericUpDown()
		Me.label15 = New System.Windows.Forms.Label()
		Me.comboRecFeatureType = New System.Windows.Forms.ComboBox()
		Me.label16 = New System.Windows.Forms.Label()
		Me.generalGroupBox.SuspendLayout()
		DirectCast(Me.nudNumberOfThreads, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.matchingThresholdUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox1.SuspendLayout()
		DirectCast(Me.genThresholdUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox2.SuspendLayout()
		Me.groupBox3.SuspendLayout()
		DirectCast(Me.nudLrnImageRescaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudLrnShapeScalingLevel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox4.SuspendLayout()
		DirectCast(Me.nudRecPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudRecImageRescaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudRecShapeScalingLevel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' generalGroupBox
		' 
		Me.generalGroupBox.Controls.Add(Me.nudNumberOfThreads)
		Me.generalGroupBox.Controls.Add(Me.comboTransformType)
		Me.generalGroupBox.Controls.Add(Me.label17)
		Me.generalGroupBox.Controls.Add(Me.label5)
		Me.generalGroupBox.Controls.Add(Me.label4)
		Me.generalGroupBox.Controls.Add(Me.cboxUseTracking)
		Me.generalGroupBox.Controls.Add(Me.comboRecSpeeds)
		Me.generalGroupBox.Controls.Add(Me.label3)
		Me.generalGroupBox.Controls.Add(Me.cboxMaskEnhancement)
		Me.generalGroupBox.Controls.Add(Me.label2)
		Me.generalGroupBox.Controls.Add(Me.matchingThresholdUpDown)
		Me.generalGroupBox.Controls.Add(Me.label1)
		Me.generalGroupBox.Location = New System.Drawing.Point(12, 12)
		Me.generalGroupBox.Name = "generalGroupBox"
		Me.generalGroupBox.Size = New System.Drawing.Size(325, 162)
		Me.generalGroupBox.TabIndex = 0
		Me.generalGroupBox.TabStop = False
		Me.generalGroupBox.Text = "General"
		' 
		' nudNumberOfThreads
		' 
		Me.nudNumberOfThreads.Location = New System.Drawing.Point(154, 134)
		Me.nudNumberOfThreads.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudNumberOfThreads.Name = "nudNumberOfThreads"
		Me.nudNumberOfThreads.Size = New System.Drawing.Size(78, 20)
		Me.nudNumberOfThreads.TabIndex = 8
		Me.nudNumberOfThreads.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' comboTransformType
		' 
		Me.comboTransformType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboTransformType.FormattingEnabled = True
		Me.comboTransformType.Location = New System.Drawing.Point(154, 106)
		Me.comboTransformType.Name = "comboTransformType"
		Me.comboTransformType.Size = New System.Drawing.Size(78, 21)
		Me.comboTransformType.TabIndex = 7
		' 
		' label17
		' 
		Me.label17.AutoSize = True
		Me.label17.Location = New System.Drawing.Point(3, 136)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(145, 13)
		Me.label17.TabIndex = 27
		Me.label17.Text = "Number of CPU cores to use:"
		' 
		' label5
		' 
		Me.label5.AutoSize = True
		Me.label5.Location = New System.Drawing.Point(67, 109)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(80, 13)
		Me.label5.TabIndex = 9
		Me.label5.Text = "Transform type:"
		' 
		' label4
		' 
		Me.label4.AutoSize = True
		Me.label4.Location = New System.Drawing.Point(77, 87)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(70, 13)
		Me.label4.TabIndex = 8
		Me.label4.Text = "Use tracking:"
		' 
		' cboxUseTracking
		' 
		Me.cboxUseTracking.AutoSize = True
		Me.cboxUseTracking.Location = New System.Drawing.Point(153, 87)
		Me.cboxUseTracking.Name = "cboxUseTracking"
		Me.cboxUseTracking.Size = New System.Drawing.Size(15, 14)
		Me.cboxUseTracking.TabIndex = 6
		Me.cboxUseTracking.UseVisualStyleBackColor = True
		' 
		' comboRecSpeeds
		' 
		Me.comboRecSpeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboRecSpeeds.FormattingEnabled = True
		Me.comboRecSpeeds.Location = New System.Drawing.Point(153, 60)
		Me.comboRecSpeeds.Name = "comboRecSpeeds"
		Me.comboRecSpeeds.Size = New System.Drawing.Size(78, 21)
		Me.comboRecSpeeds.TabIndex = 5
		' 
		' label3
		' 
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(48, 63)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(99, 13)
		Me.label3.TabIndex = 5
		Me.label3.Text = "Recognition speed:"
		' 
		' cboxMaskEnhancement
		' 
		Me.cboxMaskEnhancement.AutoSize = True
		Me.cboxMaskEnhancement.Location = New System.Drawing.Point(154, 40)
		Me.cboxMaskEnhancement.Name = "cboxMaskEnhancement"
		Me.cboxMaskEnhancement.Size = New System.Drawing.Size(15, 14)
		Me.cboxMaskEnhancement.TabIndex = 4
		Me.cboxMaskEnhancement.UseVisualStyleBackColor = True
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(3, 40)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(144, 13)
		Me.label2.TabIndex = 3
		Me.label2.Text = "Enable mask enhancements:"
		' 
		' matchingThresholdUpDown
		' 
		Me.matchingThresholdUpDown.Location = New System.Drawing.Point(154, 14)
		Me.matchingThresholdUpDown.Name = "matchingThresholdUpDown"
		Me.matchingThresholdUpDown.Size = New System.Drawing.Size(120, 20)
		Me.matchingThresholdUpDown.TabIndex = 3
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(47, 16)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(100, 13)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Matching threshold:"
		' 
		' groupBox1
		' 
		Me.groupBox1.Controls.Add(Me.genThresholdUpDown)
		Me.groupBox1.Controls.Add(Me.label8)
		Me.groupBox1.Controls.Add(Me.label9)
		Me.groupBox1.Controls.Add(Me.autoGenThresholdBox)
		Me.groupBox1.Location = New System.Drawing.Point(12, 180)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(325, 66)
		Me.groupBox1.TabIndex = 1
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "Generalization"
		' 
		' genThresholdUpDown
		' 
		Me.genThresholdUpDown.Location = New System.Drawing.Point(154, 36)
		Me.genThresholdUpDown.Name = "genThresholdUpDown"
		Me.genThresholdUpDown.Size = New System.Drawing.Size(120, 20)
		Me.genThresholdUpDown.TabIndex = 10
		' 
		' label8
		' 
		Me.label8.AutoSize = True
		Me.label8.Location = New System.Drawing.Point(76, 16)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(72, 13)
		Me.label8.TabIndex = 16
		Me.label8.Text = "Auto treshlod:"
		' 
		' label9
		' 
		Me.label9.AutoSize = True
		Me.label9.Location = New System.Drawing.Point(26, 38)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(123, 13)
		Me.label9.TabIndex = 13
		Me.label9.Text = "Generalization threshold:"
		' 
		' autoGenThresholdBox
		' 
		Me.autoGenThresholdBox.AutoSize = True
		Me.autoGenThresholdBox.Location = New System.Drawing.Point(155, 16)
		Me.autoGenThresholdBox.Name = "autoGenThresholdBox"
		Me.autoGenThresholdBox.Size = New System.Drawing.Size(15, 14)
		Me.autoGenThresholdBox.TabIndex = 9
		Me.autoGenThresholdBox.UseVisualStyleBackColor = True
		' 
		' groupBox2
		' 
		Me.groupBox2.Controls.Add(Me.btnInactiveShapeColor)
		Me.groupBox2.Controls.Add(Me.label11)
		Me.groupBox2.Controls.Add(Me.btnActiveShapeColor)
		Me.groupBox2.Controls.Add(Me.label10)
		Me.groupBox2.Location = New System.Drawing.Point(12, 248)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(325, 81)
		Me.groupBox2.TabIndex = 2
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "Colors"
		' 
		' btnInactiveShapeColor
		' 
		Me.btnInactiveShapeColor.BackColor = System.Drawing.Color.Yellow
		Me.btnInactiveShapeColor.Location = New System.Drawing.Point(154, 47)
		Me.btnInactiveShapeColor.Name = "btnInactiveShapeColor"
		Me.btnInactiveShapeColor.Size = New System.Drawing.Size(26, 27)
		Me.btnInactiveShapeColor.TabIndex = 12
		Me.btnInactiveShapeColor.UseVisualStyleBackColor = False
		' 
		' label11
		' 
		Me.label11.AutoSize = True
		Me.label11.Location = New System.Drawing.Point(43, 54)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(106, 13)
		Me.label11.TabIndex = 15
		Me.label11.Text = "Inactive shape color:"
		' 
		' btnActiveShapeColor
		' 
		Me.btnActiveShapeColor.BackColor = System.Drawing.Color.Lime
		Me.btnActiveShapeColor.Location = New System.Drawing.Point(154, 11)
		Me.btnActiveShapeColor.Name = "btnActiveShapeColor"
		Me.btnActiveShapeColor.Size = New System.Drawing.Size(26, 27)
		Me.btnActiveShapeColor.TabIndex = 11
		Me.btnActiveShapeColor.UseVisualStyleBackColor = False
		' 
		' label10
		' 
		Me.label10.AutoSize = True
		Me.label10.Location = New System.Drawing.Point(50, 18)
		Me.label10.Name = "label10"
		Me.label10.Size = New System.Drawing.Size(98, 13)
		Me.label10.TabIndex = 13
		Me.label10.Text = "Active shape color:"
		' 
		' btnOk
		' 
		Me.btnOk.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.btnOk.Location = New System.Drawing.Point(205, 335)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(75, 23)
		Me.btnOk.TabIndex = 0
		Me.btnOk.Text = "&OK"
		Me.btnOk.UseVisualStyleBackColor = True
		' 
		' btnCancel
		' 
		Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(301, 335)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		' 
		' btnReset
		' 
		Me.btnReset.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.btnReset.Location = New System.Drawing.Point(396, 335)
		Me.btnReset.Name = "btnReset"
		Me.btnReset.Size = New System.Drawing.Size(75, 23)
		Me.btnReset.TabIndex = 2
		Me.btnReset.Text = "&Reset"
		Me.btnReset.UseVisualStyleBackColor = True
		' 
		' groupBox3
		' 
		Me.groupBox3.Controls.Add(Me.chbLrnUseColorInfo)
		Me.groupBox3.Controls.Add(Me.nudLrnImageRescaleFactor)
		Me.groupBox3.Controls.Add(Me.label13)
		Me.groupBox3.Controls.Add(Me.nudLrnShapeScalingLevel)
		Me.groupBox3.Controls.Add(Me.label12)
		Me.groupBox3.Controls.Add(Me.comboLrnFeatureType)
		Me.groupBox3.Controls.Add(Me.label7)
		Me.groupBox3.Controls.Add(Me.comboLearningModes)
		Me.groupBox3.Controls.Add(Me.label6)
		Me.groupBox3.Location = New System.Drawing.Point(343, 15)
		Me.groupBox3.Name = "groupBox3"
		Me.groupBox3.Size = New System.Drawing.Size(325, 159)
		Me.groupBox3.TabIndex = 6
		Me.groupBox3.TabStop = False
		Me.groupBox3.Text = "Learning"
		' 
		' chbLrnUseColorInfo
		' 
		Me.chbLrnUseColorInfo.AutoSize = True
		Me.chbLrnUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chbLrnUseColorInfo.Location = New System.Drawing.Point(53, 131)
		Me.chbLrnUseColorInfo.Name = "chbLrnUseColorInfo"
		Me.chbLrnUseColorInfo.Size = New System.Drawing.Size(125, 17)
		Me.chbLrnUseColorInfo.TabIndex = 26
		Me.chbLrnUseColorInfo.Text = "Use color information"
		Me.chbLrnUseColorInfo.UseVisualStyleBackColor = True
		' 
		' nudLrnImageRescaleFactor
		' 
		Me.nudLrnImageRescaleFactor.DecimalPlaces = 2
		Me.nudLrnImageRescaleFactor.Location = New System.Drawing.Point(162, 102)
		Me.nudLrnImageRescaleFactor.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.nudLrnImageRescaleFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
		Me.nudLrnImageRescaleFactor.Name = "nudLrnImageRescaleFactor"
		Me.nudLrnImageRescaleFactor.Size = New System.Drawing.Size(78, 20)
		Me.nudLrnImageRescaleFactor.TabIndex = 16
		Me.nudLrnImageRescaleFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label13
		' 
		Me.label13.AutoSize = True
		Me.label13.Location = New System.Drawing.Point(50, 104)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(106, 13)
		Me.label13.TabIndex = 25
		Me.label13.Text = "Image rescale factor:"
		' 
		' nudLrnShapeScalingLevel
		' 
		Me.nudLrnShapeScalingLevel.Location = New System.Drawing.Point(162, 76)
		Me.nudLrnShapeScalingLevel.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
		Me.nudLrnShapeScalingLevel.Name = "nudLrnShapeScalingLevel"
		Me.nudLrnShapeScalingLevel.Size = New System.Drawing.Size(78, 20)
		Me.nudLrnShapeScalingLevel.TabIndex = 15
		' 
		' label12
		' 
		Me.label12.AutoSize = True
		Me.label12.Location = New System.Drawing.Point(54, 78)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(102, 13)
		Me.label12.TabIndex = 23
		Me.label12.Text = "Shape scaling level:"
		' 
		' comboLrnFeatureType
		' 
		Me.comboLrnFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboLrnFeatureType.FormattingEnabled = True
		Me.comboLrnFeatureType.Location = New System.Drawing.Point(162, 49)
		Me.comboLrnFeatureType.Name = "comboLrnFeatureType"
		Me.comboLrnFeatureType.Size = New System.Drawing.Size(78, 21)
		Me.comboLrnFeatureType.TabIndex = 14
		' 
		' label7
		' 
		Me.label7.AutoSize = True
		Me.label7.Location = New System.Drawing.Point(87, 52)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(69, 13)
		Me.label7.TabIndex = 21
		Me.label7.Text = "Feature type:"
		' 
		' comboLearningModes
		' 
		Me.comboLearningModes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboLearningModes.FormattingEnabled = True
		Me.comboLearningModes.Location = New System.Drawing.Point(162, 22)
		Me.comboLearningModes.Name = "comboLearningModes"
		Me.comboLearningModes.Size = New System.Drawing.Size(78, 21)
		Me.comboLearningModes.TabIndex = 13
		' 
		' label6
		' 
		Me.label6.AutoSize = True
		Me.label6.Location = New System.Drawing.Point(119, 25)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(37, 13)
		Me.label6.TabIndex = 19
		Me.label6.Text = "Mode:"
		' 
		' groupBox4
		' 
		Me.groupBox4.Controls.Add(Me.chbRecUseColorInfo)
		Me.groupBox4.Controls.Add(Me.nudRecPeriod)
		Me.groupBox4.Controls.Add(Me.Label18)
		Me.groupBox4.Controls.Add(Me.nudRecImageRescaleFactor)
		Me.groupBox4.Controls.Add(Me.label14)
		Me.groupBox4.Controls.Add(Me.nudRecShapeScalingLevel)
		Me.groupBox4.Controls.Add(Me.label15)
		Me.groupBox4.Controls.Add(Me.comboRecFeatureType)
		Me.groupBox4.Controls.Add(Me.label16)
		Me.groupBox4.Location = New System.Drawing.Point(343, 180)
		Me.groupBox4.Name = "groupBox4"
		Me.groupBox4.Size = New System.Drawing.Size(325, 149)
		Me.groupBox4.TabIndex = 7
		Me.groupBox4.TabStop = False
		Me.groupBox4.Text = "Recognition"
		' 
		' chbRecUseColorInfo
		' 
		Me.chbRecUseColorInfo.AutoSize = True
		Me.chbRecUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chbRecUseColorInfo.Location = New System.Drawing.Point(53, 126)
		Me.chbRecUseColorInfo.Name = "chbRecUseColorInfo"
		Me.chbRecUseColorInfo.Size = New System.Drawing.Size(125, 17)
		Me.chbRecUseColorInfo.TabIndex = 27
		Me.chbRecUseColorInfo.Text = "Use color information"
		Me.chbRecUseColorInfo.UseVisualStyleBackColor = True
		' 
		' nudRecPeriod
		' 
		Me.nudRecPeriod.Location = New System.Drawing.Point(162, 103)
		Me.nudRecPeriod.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
		Me.nudRecPeriod.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudRecPeriod.Name = "nudRecPeriod"
		Me.nudRecPeriod.Size = New System.Drawing.Size(78, 20)
		Me.nudRecPeriod.TabIndex = 20
		Me.nudRecPeriod.Value = New Decimal(New Integer() {100, 0, 0, 0})
		' 
		' Label18
		' 
		Me.Label18.AutoSize = True
		Me.Label18.Location = New System.Drawing.Point(17, 105)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(139, 13)
		Me.Label18.TabIndex = 27
		Me.Label18.Text = "Tracking recognition period:"
		' 
		' nudRecImageRescaleFactor
		' 
		Me.nudRecImageRescaleFactor.DecimalPlaces = 2
		Me.nudRecImageRescaleFactor.Location = New System.Drawing.Point(162, 77)
		Me.nudRecImageRescaleFactor.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.nudRecImageRescaleFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
		Me.nudRecImageRescaleFactor.Name = "nudRecImageRescaleFactor"
		Me.nudRecImageRescaleFactor.Size = New System.Drawing.Size(78, 20)
		Me.nudRecImageRescaleFactor.TabIndex = 19
		Me.nudRecImageRescaleFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label14
		' 
		Me.label14.AutoSize = True
		Me.label14.Location = New System.Drawing.Point(50, 79)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(106, 13)
		Me.label14.TabIndex = 25
		Me.label14.Text = "Image rescale factor:"
		' 
		' nudRecShapeScalingLevel
		' 
		Me.nudRecShapeScalingLevel.Location = New System.Drawing.Point(162, 51)
		Me.nudRecShapeScalingLevel.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
		Me.nudRecShapeScalingLevel.Name = "nudRecShapeScalingLevel"
		Me.nudRecShapeScalingLevel.Size = New System.Drawing.Size(78, 20)
		Me.nudRecShapeScalingLevel.TabIndex = 18
		' 
		' label15
		' 
		Me.label15.AutoSize = True
		Me.label15.Location = New System.Drawing.Point(54, 53)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(102, 13)
		Me.label15.TabIndex = 23
		Me.label15.Text = "Shape scaling level:"
		' 
		' comboRecFeatureType
		' 
		Me.comboRecFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboRecFeatureType.FormattingEnabled = True
		Me.comboRecFeatureType.Location = New System.Drawing.Point(162, 24)
		Me.comboRecFeatureType.Name = "comboRecFeatureType"
		Me.comboRecFeatureType.Size = New System.Drawing.Size(78, 21)
		Me.comboRecFeatureType.TabIndex = 17
		' 
		' label16
		' 
		Me.label16.AutoSize = True
		Me.label16.Location = New System.Drawing.Point(87, 27)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(69, 13)
		Me.label16.TabIndex = 21
		Me.label16.Text = "Feature type:"
		' 
		' OptionsForm
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(683, 361)
		Me.Controls.Add(Me.groupBox4)
		Me.Controls.Add(Me.groupBox3)
		Me.Controls.Add(Me.btnReset)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOk)
		Me.Controls.Add(Me.groupBox2)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.generalGroupBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "OptionsForm"
		Me.Text = "Options"
		Me.generalGroupBox.ResumeLayout(False)
		Me.generalGroupBox.PerformLayout()
		DirectCast(Me.nudNumberOfThreads, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.matchingThresholdUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		DirectCast(Me.genThresholdUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox2.ResumeLayout(False)
		Me.groupBox2.PerformLayout()
		Me.groupBox3.ResumeLayout(False)
		Me.groupBox3.PerformLayout()
		DirectCast(Me.nudLrnImageRescaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudLrnShapeScalingLevel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox4.ResumeLayout(False)
		Me.groupBox4.PerformLayout()
		DirectCast(Me.nudRecPeriod, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudRecImageRescaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudRecShapeScalingLevel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

	Private generalGroupBox As System.Windows.Forms.GroupBox
	Private label1 As System.Windows.Forms.Label
	Private WithEvents comboRecSpeeds As System.Windows.Forms.ComboBox
	Private label3 As System.Windows.Forms.Label
	Private cboxMaskEnhancement As System.Windows.Forms.CheckBox
	Private label2 As System.Windows.Forms.Label
	Private matchingThresholdUpDown As System.Windows.Forms.NumericUpDown
	Private comboTransformType As System.Windows.Forms.ComboBox
	Private label5 As System.Windows.Forms.Label
	Private label4 As System.Windows.Forms.Label
	Private cboxUseTracking As System.Windows.Forms.CheckBox
	Private groupBox1 As System.Windows.Forms.GroupBox
	Private genThresholdUpDown As System.Windows.Forms.NumericUpDown
	Private label8 As System.Windows.Forms.Label
	Private label9 As System.Windows.Forms.Label
	Private autoGenThresholdBox As System.Windows.Forms.CheckBox
	Private label10 As System.Windows.Forms.Label
	Private groupBox2 As System.Windows.Forms.GroupBox
	Private WithEvents btnInactiveShapeColor As System.Windows.Forms.Button
	Private label11 As System.Windows.Forms.Label
	Private WithEvents btnActiveShapeColor As System.Windows.Forms.Button
	Private colorDialog1 As System.Windows.Forms.ColorDialog
	Private WithEvents btnOk As System.Windows.Forms.Button
	Private WithEvents btnCancel As System.Windows.Forms.Button
	Private WithEvents btnReset As System.Windows.Forms.Button
	Private groupBox3 As System.Windows.Forms.GroupBox
	Private nudLrnImageRescaleFactor As System.Windows.Forms.NumericUpDown
	Private label13 As System.Windows.Forms.Label
	Private nudLrnShapeScalingLevel As System.Windows.Forms.NumericUpDown
	Private label12 As System.Windows.Forms.Label
	Private WithEvents comboLrnFeatureType As System.Windows.Forms.ComboBox
	Private label7 As System.Windows.Forms.Label
	Private comboLearningModes As System.Windows.Forms.ComboBox
	Private label6 As System.Windows.Forms.Label
	Private groupBox4 As System.Windows.Forms.GroupBox
	Private nudNumberOfThreads As System.Windows.Forms.NumericUpDown
	Private label17 As System.Windows.Forms.Label
	Private nudRecImageRescaleFactor As System.Windows.Forms.NumericUpDown
	Private label14 As System.Windows.Forms.Label
	Private nudRecShapeScalingLevel As System.Windows.Forms.NumericUpDown
	Private label15 As System.Windows.Forms.Label
	Private WithEvents comboRecFeatureType As System.Windows.Forms.ComboBox
	Private label16 As System.Windows.Forms.Label
	Private WithEvents nudRecPeriod As System.Windows.Forms.NumericUpDown
	Private WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents chbLrnUseColorInfo As System.Windows.Forms.CheckBox
	Friend WithEvents chbRecUseColorInfo As System.Windows.Forms.CheckBox
End Class
End Namespace
