Partial Class OptionsForm
	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Windows Form Designer generated code"

	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(OptionsForm))
		Me.btnSaveOptions = New System.Windows.Forms.Button()
		Me.tabControl1 = New System.Windows.Forms.TabControl()
		Me.tabPage2 = New System.Windows.Forms.TabPage()
		Me.nudNumberOfThreads = New System.Windows.Forms.NumericUpDown()
		Me.groupBox4 = New System.Windows.Forms.GroupBox()
		Me.nudPeriod = New System.Windows.Forms.NumericUpDown()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.nudRecImageRescaleFactor = New System.Windows.Forms.NumericUpDown()
		Me.label14 = New System.Windows.Forms.Label()
		Me.nudRecShapeScalingLevel = New System.Windows.Forms.NumericUpDown()
		Me.label15 = New System.Windows.Forms.Label()
		Me.comboRecFeatureType = New System.Windows.Forms.ComboBox()
		Me.label16 = New System.Windows.Forms.Label()
		Me.label17 = New System.Windows.Forms.Label()
		Me.groupBox3 = New System.Windows.Forms.GroupBox()
		Me.nudLrnImageRescaleFactor = New System.Windows.Forms.NumericUpDown()
		Me.label13 = New System.Windows.Forms.Label()
		Me.nudLrnShapeScalingLevel = New System.Windows.Forms.NumericUpDown()
		Me.label12 = New System.Windows.Forms.Label()
		Me.comboLrnFeatureType = New System.Windows.Forms.ComboBox()
		Me.label7 = New System.Windows.Forms.Label()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.rbFrameCount = New System.Windows.Forms.RadioButton()
		Me.numFramesLearnHolder = New System.Windows.Forms.NumericUpDown()
		Me.rbTime = New System.Windows.Forms.RadioButton()
		Me.numFramesLearnModel = New System.Windows.Forms.NumericUpDown()
		Me.numSecondsLearnHolder = New System.Windows.Forms.NumericUpDown()
		Me.label4 = New System.Windows.Forms.Label()
		Me.numSecondsLearnModel = New System.Windows.Forms.NumericUpDown()
		Me.label3 = New System.Windows.Forms.Label()
		Me.label1 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.chUseAdaptiveSeparation = New System.Windows.Forms.CheckBox()
		Me.chUseEnhancedMask = New System.Windows.Forms.CheckBox()
		Me.chLowSpeed = New System.Windows.Forms.CheckBox()
		Me.chUseTracking = New System.Windows.Forms.CheckBox()
		Me.labelThresholdValue = New System.Windows.Forms.Label()
		Me.labelRecognitionThreshold = New System.Windows.Forms.Label()
		Me.trackBarThreshold = New System.Windows.Forms.TrackBar()
		Me.chbLrnUseColorInfo = New System.Windows.Forms.CheckBox()
		Me.chbRecUseColorInfo = New System.Windows.Forms.CheckBox()
		Me.tabControl1.SuspendLayout()
		Me.tabPage2.SuspendLayout()
		DirectCast(Me.nudNumberOfThreads, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox4.SuspendLayout()
		DirectCast(Me.nudPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudRecImageRescaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudRecShapeScalingLevel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox3.SuspendLayout()
		DirectCast(Me.nudLrnImageRescaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudLrnShapeScalingLevel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox1.SuspendLayout()
		DirectCast(Me.numFramesLearnHolder, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.numFramesLearnModel, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.numSecondsLearnHolder, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.numSecondsLearnModel, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.trackBarThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' btnSaveOptions
		' 
		Me.btnSaveOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSaveOptions.Location = New System.Drawing.Point(520, 391)
		Me.btnSaveOptions.Name = "btnSaveOptions"
		Me.btnSaveOptions.Size = New System.Drawing.Size(75, 23)
		Me.btnSaveOptions.TabIndex = 2
		Me.btnSaveOptions.Text = "&Save"
		Me.btnSaveOptions.UseVisualStyleBackColor = True
		' 
		' tabControl1
		' 
		Me.tabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tabControl1.Controls.Add(Me.tabPage2)
		Me.tabControl1.Location = New System.Drawing.Point(12, 12)
		Me.tabControl1.Name = "tabControl1"
		Me.tabControl1.SelectedIndex = 0
		Me.tabControl1.Size = New System.Drawing.Size(583, 373)
		Me.tabControl1.TabIndex = 7
		' 
		' tabPage2
		' 
		Me.tabPage2.Controls.Add(Me.nudNumberOfThreads)
		Me.tabPage2.Controls.Add(Me.groupBox4)
		Me.tabPage2.Controls.Add(Me.label17)
		Me.tabPage2.Controls.Add(Me.groupBox3)
		Me.tabPage2.Controls.Add(Me.groupBox1)
		Me.tabPage2.Controls.Add(Me.chUseAdaptiveSeparation)
		Me.tabPage2.Controls.Add(Me.chUseEnhancedMask)
		Me.tabPage2.Controls.Add(Me.chLowSpeed)
		Me.tabPage2.Controls.Add(Me.chUseTracking)
		Me.tabPage2.Controls.Add(Me.labelThresholdValue)
		Me.tabPage2.Controls.Add(Me.labelRecognitionThreshold)
		Me.tabPage2.Controls.Add(Me.trackBarThreshold)
		Me.tabPage2.Location = New System.Drawing.Point(4, 22)
		Me.tabPage2.Name = "tabPage2"
		Me.tabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.tabPage2.Size = New System.Drawing.Size(575, 347)
		Me.tabPage2.TabIndex = 1
		Me.tabPage2.Text = "SentiSight algorithm"
		Me.tabPage2.UseVisualStyleBackColor = True
		' 
		' nudNumberOfThreads
		' 
		Me.nudNumberOfThreads.Location = New System.Drawing.Point(153, 102)
		Me.nudNumberOfThreads.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudNumberOfThreads.Name = "nudNumberOfThreads"
		Me.nudNumberOfThreads.Size = New System.Drawing.Size(78, 20)
		Me.nudNumberOfThreads.TabIndex = 17
		Me.nudNumberOfThreads.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' groupBox4
		' 
		Me.groupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBox4.Controls.Add(Me.chbRecUseColorInfo)
		Me.groupBox4.Controls.Add(Me.nudPeriod)
		Me.groupBox4.Controls.Add(Me.Label5)
		Me.groupBox4.Controls.Add(Me.nudRecImageRescaleFactor)
		Me.groupBox4.Controls.Add(Me.label14)
		Me.groupBox4.Controls.Add(Me.nudRecShapeScalingLevel)
		Me.groupBox4.Controls.Add(Me.label15)
		Me.groupBox4.Controls.Add(Me.comboRecFeatureType)
		Me.groupBox4.Controls.Add(Me.label16)
		Me.groupBox4.Location = New System.Drawing.Point(312, 136)
		Me.groupBox4.Name = "groupBox4"
		Me.groupBox4.Size = New System.Drawing.Size(257, 148)
		Me.groupBox4.TabIndex = 20
		Me.groupBox4.TabStop = False
		Me.groupBox4.Text = "Recognition"
		' 
		' nudPeriod
		' 
		Me.nudPeriod.Enabled = False
		Me.nudPeriod.Location = New System.Drawing.Point(162, 95)
		Me.nudPeriod.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
		Me.nudPeriod.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudPeriod.Name = "nudPeriod"
		Me.nudPeriod.Size = New System.Drawing.Size(78, 20)
		Me.nudPeriod.TabIndex = 28
		Me.nudPeriod.Value = New Decimal(New Integer() {100, 0, 0, 0})
		' 
		' Label5
		' 
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(17, 99)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(139, 13)
		Me.Label5.TabIndex = 27
		Me.Label5.Text = "Tracking recognition period:"
		' 
		' nudRecImageRescaleFactor
		' 
		Me.nudRecImageRescaleFactor.DecimalPlaces = 2
		Me.nudRecImageRescaleFactor.Location = New System.Drawing.Point(162, 67)
		Me.nudRecImageRescaleFactor.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.nudRecImageRescaleFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
		Me.nudRecImageRescaleFactor.Name = "nudRecImageRescaleFactor"
		Me.nudRecImageRescaleFactor.Size = New System.Drawing.Size(78, 20)
		Me.nudRecImageRescaleFactor.TabIndex = 26
		Me.nudRecImageRescaleFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label14
		' 
		Me.label14.AutoSize = True
		Me.label14.Location = New System.Drawing.Point(50, 69)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(106, 13)
		Me.label14.TabIndex = 25
		Me.label14.Text = "Image rescale factor:"
		' 
		' nudRecShapeScalingLevel
		' 
		Me.nudRecShapeScalingLevel.Location = New System.Drawing.Point(162, 41)
		Me.nudRecShapeScalingLevel.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
		Me.nudRecShapeScalingLevel.Name = "nudRecShapeScalingLevel"
		Me.nudRecShapeScalingLevel.Size = New System.Drawing.Size(78, 20)
		Me.nudRecShapeScalingLevel.TabIndex = 24
		' 
		' label15
		' 
		Me.label15.AutoSize = True
		Me.label15.Location = New System.Drawing.Point(54, 43)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(102, 13)
		Me.label15.TabIndex = 23
		Me.label15.Text = "Shape scaling level:"
		' 
		' comboRecFeatureType
		' 
		Me.comboRecFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboRecFeatureType.FormattingEnabled = True
		Me.comboRecFeatureType.Location = New System.Drawing.Point(162, 16)
		Me.comboRecFeatureType.Name = "comboRecFeatureType"
		Me.comboRecFeatureType.Size = New System.Drawing.Size(78, 21)
		Me.comboRecFeatureType.TabIndex = 22
		' 
		' label16
		' 
		Me.label16.AutoSize = True
		Me.label16.Location = New System.Drawing.Point(87, 19)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(69, 13)
		Me.label16.TabIndex = 21
		Me.label16.Text = "Feature type:"
		' 
		' label17
		' 
		Me.label17.AutoSize = True
		Me.label17.Location = New System.Drawing.Point(6, 104)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(145, 13)
		Me.label17.TabIndex = 27
		Me.label17.Text = "Number of CPU cores to use:"
		' 
		' groupBox3
		' 
		Me.groupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBox3.Controls.Add(Me.chbLrnUseColorInfo)
		Me.groupBox3.Controls.Add(Me.nudLrnImageRescaleFactor)
		Me.groupBox3.Controls.Add(Me.label13)
		Me.groupBox3.Controls.Add(Me.nudLrnShapeScalingLevel)
		Me.groupBox3.Controls.Add(Me.label12)
		Me.groupBox3.Controls.Add(Me.comboLrnFeatureType)
		Me.groupBox3.Controls.Add(Me.label7)
		Me.groupBox3.Location = New System.Drawing.Point(312, 6)
		Me.groupBox3.Name = "groupBox3"
		Me.groupBox3.Size = New System.Drawing.Size(257, 134)
		Me.groupBox3.TabIndex = 19
		Me.groupBox3.TabStop = False
		Me.groupBox3.Text = "Learning"
		' 
		' nudLrnImageRescaleFactor
		' 
		Me.nudLrnImageRescaleFactor.DecimalPlaces = 2
		Me.nudLrnImageRescaleFactor.Location = New System.Drawing.Point(166, 73)
		Me.nudLrnImageRescaleFactor.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.nudLrnImageRescaleFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
		Me.nudLrnImageRescaleFactor.Name = "nudLrnImageRescaleFactor"
		Me.nudLrnImageRescaleFactor.Size = New System.Drawing.Size(78, 20)
		Me.nudLrnImageRescaleFactor.TabIndex = 26
		Me.nudLrnImageRescaleFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label13
		' 
		Me.label13.AutoSize = True
		Me.label13.Location = New System.Drawing.Point(54, 75)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(106, 13)
		Me.label13.TabIndex = 25
		Me.label13.Text = "Image rescale factor:"
		' 
		' nudLrnShapeScalingLevel
		' 
		Me.nudLrnShapeScalingLevel.Location = New System.Drawing.Point(166, 47)
		Me.nudLrnShapeScalingLevel.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
		Me.nudLrnShapeScalingLevel.Name = "nudLrnShapeScalingLevel"
		Me.nudLrnShapeScalingLevel.Size = New System.Drawing.Size(78, 20)
		Me.nudLrnShapeScalingLevel.TabIndex = 24
		' 
		' label12
		' 
		Me.label12.AutoSize = True
		Me.label12.Location = New System.Drawing.Point(58, 49)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(102, 13)
		Me.label12.TabIndex = 23
		Me.label12.Text = "Shape scaling level:"
		' 
		' comboLrnFeatureType
		' 
		Me.comboLrnFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboLrnFeatureType.FormattingEnabled = True
		Me.comboLrnFeatureType.Location = New System.Drawing.Point(166, 20)
		Me.comboLrnFeatureType.Name = "comboLrnFeatureType"
		Me.comboLrnFeatureType.Size = New System.Drawing.Size(78, 21)
		Me.comboLrnFeatureType.TabIndex = 22
		' 
		' label7
		' 
		Me.label7.AutoSize = True
		Me.label7.Location = New System.Drawing.Point(91, 23)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(69, 13)
		Me.label7.TabIndex = 21
		Me.label7.Text = "Feature type:"
		' 
		' groupBox1
		' 
		Me.groupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.groupBox1.Controls.Add(Me.rbFrameCount)
		Me.groupBox1.Controls.Add(Me.numFramesLearnHolder)
		Me.groupBox1.Controls.Add(Me.rbTime)
		Me.groupBox1.Controls.Add(Me.numFramesLearnModel)
		Me.groupBox1.Controls.Add(Me.numSecondsLearnHolder)
		Me.groupBox1.Controls.Add(Me.label4)
		Me.groupBox1.Controls.Add(Me.numSecondsLearnModel)
		Me.groupBox1.Controls.Add(Me.label3)
		Me.groupBox1.Controls.Add(Me.label1)
		Me.groupBox1.Controls.Add(Me.label2)
		Me.groupBox1.Location = New System.Drawing.Point(6, 136)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(300, 148)
		Me.groupBox1.TabIndex = 18
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "Learning process"
		' 
		' rbFrameCount
		' 
		Me.rbFrameCount.AutoSize = True
		Me.rbFrameCount.Location = New System.Drawing.Point(159, 19)
		Me.rbFrameCount.Name = "rbFrameCount"
		Me.rbFrameCount.Size = New System.Drawing.Size(107, 17)
		Me.rbFrameCount.TabIndex = 14
		Me.rbFrameCount.TabStop = True
		Me.rbFrameCount.Text = "Image count limit "
		Me.rbFrameCount.UseVisualStyleBackColor = True
		' 
		' numFramesLearnHolder
		' 
		Me.numFramesLearnHolder.Location = New System.Drawing.Point(159, 59)
		Me.numFramesLearnHolder.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
		Me.numFramesLearnHolder.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numFramesLearnHolder.Name = "numFramesLearnHolder"
		Me.numFramesLearnHolder.Size = New System.Drawing.Size(120, 20)
		Me.numFramesLearnHolder.TabIndex = 13
		Me.numFramesLearnHolder.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' rbTime
		' 
		Me.rbTime.AutoSize = True
		Me.rbTime.Location = New System.Drawing.Point(12, 19)
		Me.rbTime.Name = "rbTime"
		Me.rbTime.Size = New System.Drawing.Size(117, 17)
		Me.rbTime.TabIndex = 14
		Me.rbTime.TabStop = True
		Me.rbTime.Text = "Time limit (seconds)"
		Me.rbTime.UseVisualStyleBackColor = True
		' 
		' numFramesLearnModel
		' 
		Me.numFramesLearnModel.Location = New System.Drawing.Point(159, 107)
		Me.numFramesLearnModel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
		Me.numFramesLearnModel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numFramesLearnModel.Name = "numFramesLearnModel"
		Me.numFramesLearnModel.Size = New System.Drawing.Size(120, 20)
		Me.numFramesLearnModel.TabIndex = 12
		Me.numFramesLearnModel.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' numSecondsLearnHolder
		' 
		Me.numSecondsLearnHolder.Location = New System.Drawing.Point(12, 59)
		Me.numSecondsLearnHolder.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
		Me.numSecondsLearnHolder.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numSecondsLearnHolder.Name = "numSecondsLearnHolder"
		Me.numSecondsLearnHolder.Size = New System.Drawing.Size(120, 20)
		Me.numSecondsLearnHolder.TabIndex = 13
		Me.numSecondsLearnHolder.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label4
		' 
		Me.label4.AutoSize = True
		Me.label4.Location = New System.Drawing.Point(156, 43)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(38, 13)
		Me.label4.TabIndex = 16
		Me.label4.Text = "Holder"
		' 
		' numSecondsLearnModel
		' 
		Me.numSecondsLearnModel.Location = New System.Drawing.Point(12, 107)
		Me.numSecondsLearnModel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
		Me.numSecondsLearnModel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numSecondsLearnModel.Name = "numSecondsLearnModel"
		Me.numSecondsLearnModel.Size = New System.Drawing.Size(120, 20)
		Me.numSecondsLearnModel.TabIndex = 12
		Me.numSecondsLearnModel.Value = New Decimal(New Integer() {1, 0, 0, 0})
		' 
		' label3
		' 
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(156, 91)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(36, 13)
		Me.label3.TabIndex = 15
		Me.label3.Text = "Model"
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(9, 43)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(38, 13)
		Me.label1.TabIndex = 16
		Me.label1.Text = "Holder"
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(9, 91)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(36, 13)
		Me.label2.TabIndex = 15
		Me.label2.Text = "Model"
		' 
		' chUseAdaptiveSeparation
		' 
		Me.chUseAdaptiveSeparation.AutoSize = True
		Me.chUseAdaptiveSeparation.Location = New System.Drawing.Point(9, 61)
		Me.chUseAdaptiveSeparation.Name = "chUseAdaptiveSeparation"
		Me.chUseAdaptiveSeparation.Size = New System.Drawing.Size(190, 17)
		Me.chUseAdaptiveSeparation.TabIndex = 17
		Me.chUseAdaptiveSeparation.Text = "Use Adaptive Separation Algorithm"
		Me.chUseAdaptiveSeparation.UseVisualStyleBackColor = True
		' 
		' chUseEnhancedMask
		' 
		Me.chUseEnhancedMask.AutoSize = True
		Me.chUseEnhancedMask.Location = New System.Drawing.Point(9, 38)
		Me.chUseEnhancedMask.Name = "chUseEnhancedMask"
		Me.chUseEnhancedMask.Size = New System.Drawing.Size(126, 17)
		Me.chUseEnhancedMask.TabIndex = 17
		Me.chUseEnhancedMask.Text = "Use Enhanced Mask"
		Me.chUseEnhancedMask.UseVisualStyleBackColor = True
		' 
		' chLowSpeed
		' 
		Me.chLowSpeed.AutoSize = True
		Me.chLowSpeed.Location = New System.Drawing.Point(9, 84)
		Me.chLowSpeed.Name = "chLowSpeed"
		Me.chLowSpeed.Size = New System.Drawing.Size(113, 17)
		Me.chLowSpeed.TabIndex = 17
		Me.chLowSpeed.Text = "Low Speed Mode "
		Me.chLowSpeed.UseVisualStyleBackColor = True
		' 
		' chUseTracking
		' 
		Me.chUseTracking.AutoSize = True
		Me.chUseTracking.Location = New System.Drawing.Point(9, 15)
		Me.chUseTracking.Name = "chUseTracking"
		Me.chUseTracking.Size = New System.Drawing.Size(86, 17)
		Me.chUseTracking.TabIndex = 17
		Me.chUseTracking.Text = "Use tracking"
		Me.chUseTracking.UseVisualStyleBackColor = True
		' 
		' labelThresholdValue
		' 
		Me.labelThresholdValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.labelThresholdValue.AutoSize = True
		Me.labelThresholdValue.Location = New System.Drawing.Point(6, 331)
		Me.labelThresholdValue.Name = "labelThresholdValue"
		Me.labelThresholdValue.Size = New System.Drawing.Size(29, 13)
		Me.labelThresholdValue.TabIndex = 9
		Me.labelThresholdValue.Text = "label"
		' 
		' labelRecognitionThreshold
		' 
		Me.labelRecognitionThreshold.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.labelRecognitionThreshold.AutoSize = True
		Me.labelRecognitionThreshold.Location = New System.Drawing.Point(6, 287)
		Me.labelRecognitionThreshold.Name = "labelRecognitionThreshold"
		Me.labelRecognitionThreshold.Size = New System.Drawing.Size(180, 13)
		Me.labelRecognitionThreshold.TabIndex = 8
		Me.labelRecognitionThreshold.Text = "Recognition similarity score threshold"
		' 
		' trackBarThreshold
		' 
		Me.trackBarThreshold.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.trackBarThreshold.BackColor = System.Drawing.SystemColors.Control
		Me.trackBarThreshold.Location = New System.Drawing.Point(6, 303)
		Me.trackBarThreshold.Maximum = 2000000
		Me.trackBarThreshold.Name = "trackBarThreshold"
		Me.trackBarThreshold.Size = New System.Drawing.Size(567, 45)
		Me.trackBarThreshold.TabIndex = 7
		Me.trackBarThreshold.TickFrequency = 500
		Me.trackBarThreshold.TickStyle = System.Windows.Forms.TickStyle.None
		' 
		' chbLrnUseColorInfo
		' 
		Me.chbLrnUseColorInfo.AutoSize = True
		Me.chbLrnUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chbLrnUseColorInfo.Location = New System.Drawing.Point(53, 99)
		Me.chbLrnUseColorInfo.Name = "chbLrnUseColorInfo"
		Me.chbLrnUseColorInfo.Size = New System.Drawing.Size(125, 17)
		Me.chbLrnUseColorInfo.TabIndex = 27
		Me.chbLrnUseColorInfo.Text = "Use color information"
		Me.chbLrnUseColorInfo.UseVisualStyleBackColor = True
		' 
		' chbRecUseColorInfo
		' 
		Me.chbRecUseColorInfo.AutoSize = True
		Me.chbRecUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chbRecUseColorInfo.Location = New System.Drawing.Point(53, 125)
		Me.chbRecUseColorInfo.Name = "chbRecUseColorInfo"
		Me.chbRecUseColorInfo.Size = New System.Drawing.Size(125, 17)
		Me.chbRecUseColorInfo.TabIndex = 28
		Me.chbRecUseColorInfo.Text = "Use color information"
		Me.chbRecUseColorInfo.UseVisualStyleBackColor = True
		' 
		' OptionsForm
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(599, 422)
		Me.Controls.Add(Me.tabControl1)
		Me.Controls.Add(Me.btnSaveOptions)
		Me.Icon = DirectCast(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(449, 431)
		Me.Name = "OptionsForm"
		Me.Text = "Options"
		Me.tabControl1.ResumeLayout(False)
		Me.tabPage2.ResumeLayout(False)
		Me.tabPage2.PerformLayout()
		DirectCast(Me.nudNumberOfThreads, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox4.ResumeLayout(False)
		Me.groupBox4.PerformLayout()
		DirectCast(Me.nudPeriod, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudRecImageRescaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudRecShapeScalingLevel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox3.ResumeLayout(False)
		Me.groupBox3.PerformLayout()
		DirectCast(Me.nudLrnImageRescaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudLrnShapeScalingLevel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		DirectCast(Me.numFramesLearnHolder, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.numFramesLearnModel, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.numSecondsLearnHolder, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.numSecondsLearnModel, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.trackBarThreshold, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

	#End Region

	Private WithEvents btnSaveOptions As System.Windows.Forms.Button
	Private tabControl1 As System.Windows.Forms.TabControl
	Private tabPage2 As System.Windows.Forms.TabPage
	Private labelThresholdValue As System.Windows.Forms.Label
	Private labelRecognitionThreshold As System.Windows.Forms.Label
	Private WithEvents trackBarThreshold As System.Windows.Forms.TrackBar
	Private label2 As System.Windows.Forms.Label
	Private label1 As System.Windows.Forms.Label
	Private rbTime As System.Windows.Forms.RadioButton
	Private numSecondsLearnModel As System.Windows.Forms.NumericUpDown
	Private numSecondsLearnHolder As System.Windows.Forms.NumericUpDown
	Private chUseEnhancedMask As System.Windows.Forms.CheckBox
	Private chUseTracking As System.Windows.Forms.CheckBox
	Private groupBox1 As System.Windows.Forms.GroupBox
	Private rbFrameCount As System.Windows.Forms.RadioButton
	Private numFramesLearnHolder As System.Windows.Forms.NumericUpDown
	Private numFramesLearnModel As System.Windows.Forms.NumericUpDown
	Private label4 As System.Windows.Forms.Label
	Private label3 As System.Windows.Forms.Label
	Private chUseAdaptiveSeparation As System.Windows.Forms.CheckBox
	Private WithEvents chLowSpeed As System.Windows.Forms.CheckBox
	Private groupBox4 As System.Windows.Forms.GroupBox
	Private nudNumberOfThreads As System.Windows.Forms.NumericUpDown
	Private label17 As System.Windows.Forms.Label
	Private nudRecImageRescaleFactor As System.Windows.Forms.NumericUpDown
	Private label14 As System.Windows.Forms.Label
	Private nudRecShapeScalingLevel As System.Windows.Forms.NumericUpDown
	Private label15 As System.Windows.Forms.Label
	Private WithEvents comboRecFeatureType As System.Windows.Forms.ComboBox
	Private label16 As System.Windows.Forms.Label
	Private groupBox3 As System.Windows.Forms.GroupBox
	Private nudLrnImageRescaleFactor As System.Windows.Forms.NumericUpDown
	Private label13 As System.Windows.Forms.Label
	Private nudLrnShapeScalingLevel As System.Windows.Forms.NumericUpDown
	Private label12 As System.Windows.Forms.Label
	Private WithEvents comboLrnFeatureType As System.Windows.Forms.ComboBox
	Private label7 As System.Windows.Forms.Label
	Private WithEvents nudPeriod As System.Windows.Forms.NumericUpDown
	Private WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents chbRecUseColorInfo As System.Windows.Forms.CheckBox
	Friend WithEvents chbLrnUseColorInfo As System.Windows.Forms.CheckBox
End Class
