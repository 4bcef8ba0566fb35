Imports Neurotec.Samples.Controls

Namespace Forms
	Partial Public Class MainForm

		''' <summary>
		''' Required designer variable.
		''' </summary>
		Private components As System.ComponentModel.IContainer = Nothing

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

		''' <summary>
		''' Required method for Designer support - do not modify
		''' the contents of this method with the code editor.
		''' </summary>
		Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
			Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
			Me.fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.learnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.recognizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.liveRecognitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
			Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.navigationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.nextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.previousToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.playToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.stopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.toolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.panToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.transformToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.createEditShapeToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
			Me.markAsInvalidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.reloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
			Me.optionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.databaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.addToDatabaseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.removeFromDatabaseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.clearDatabaseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
			Me.toolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
			Me.toolStripHelpBox = New System.Windows.Forms.ToolStrip()
			Me.objectSelectionBox1 = New Neurotec.Samples.Controls.ObjectSelectionBox()
			Me.panelStopCapturing = New System.Windows.Forms.Panel()
			Me.label1 = New System.Windows.Forms.Label()
			Me.btnStopCapturing = New System.Windows.Forms.Button()
			Me.toolStripTools = New System.Windows.Forms.ToolStrip()
			Me.toolStripButtonPan = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonTransform = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonCreateEdit = New System.Windows.Forms.ToolStripButton()
			Me.toolStripModels = New System.Windows.Forms.ToolStrip()
			Me.toolStripTasks = New System.Windows.Forms.ToolStrip()
			Me.toolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
			Me.comboBoxImageSource = New System.Windows.Forms.ToolStripComboBox()
			Me.toolStripButtonLearn = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonRecognize = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonLive = New System.Windows.Forms.ToolStripButton()
			Me.toolStripFrameControl = New System.Windows.Forms.ToolStrip()
			Me.toolStripButton4 = New System.Windows.Forms.ToolStripButton()
			Me.toolStripNudFrameNumber = New Neurotec.Samples.Controls.ToolStripNumericUpDown()
			Me.toolStripButton5 = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonPlay = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonStop = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonMarkInvalid = New System.Windows.Forms.ToolStripButton()
			Me.toolStripButtonReload = New System.Windows.Forms.ToolStripButton()
			Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
			Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
			Me.playTimer = New System.Windows.Forms.Timer(Me.components)
			Me.toolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
			Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
			Me.tsLabelQuality = New System.Windows.Forms.ToolStripStatusLabel()
			Me.menuStrip1.SuspendLayout()
			Me.toolStripContainer1.BottomToolStripPanel.SuspendLayout()
			Me.toolStripContainer1.ContentPanel.SuspendLayout()
			Me.toolStripContainer1.LeftToolStripPanel.SuspendLayout()
			Me.toolStripContainer1.RightToolStripPanel.SuspendLayout()
			Me.toolStripContainer1.TopToolStripPanel.SuspendLayout()
			Me.toolStripContainer1.SuspendLayout()
			Me.objectSelectionBox1.SuspendLayout()
			Me.panelStopCapturing.SuspendLayout()
			Me.toolStripTools.SuspendLayout()
			Me.toolStripTasks.SuspendLayout()
			Me.toolStripFrameControl.SuspendLayout()
			Me.statusStrip1.SuspendLayout()
			Me.SuspendLayout()
			' 
			' menuStrip1
			' 
			Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileToolStripMenuItem, Me.navigationToolStripMenuItem, Me.toolsToolStripMenuItem, Me.databaseToolStripMenuItem, Me.helpToolStripMenuItem})
			Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
			Me.menuStrip1.Name = "menuStrip1"
			Me.menuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
			Me.menuStrip1.Size = New System.Drawing.Size(1013, 24)
			Me.menuStrip1.TabIndex = 0
			Me.menuStrip1.Text = "menuStrip1"
			' 
			' fileToolStripMenuItem
			' 
			Me.fileToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
			Me.fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.learnToolStripMenuItem, Me.recognizeToolStripMenuItem, Me.liveRecognitionToolStripMenuItem, Me.toolStripSeparator2, Me.exitToolStripMenuItem})
			Me.fileToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			Me.fileToolStripMenuItem.Name = "fileToolStripMenuItem"
			Me.fileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
			Me.fileToolStripMenuItem.Text = "File"
			Me.fileToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
			' 
			' learnToolStripMenuItem
			' 
			Me.learnToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			Me.learnToolStripMenuItem.Name = "learnToolStripMenuItem"
			Me.learnToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
			Me.learnToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
			Me.learnToolStripMenuItem.Text = "Learn"
			Me.learnToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.TopLeft
			Me.learnToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
			' 
			' recognizeToolStripMenuItem
			' 
			Me.recognizeToolStripMenuItem.Name = "recognizeToolStripMenuItem"
			Me.recognizeToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
			Me.recognizeToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
			Me.recognizeToolStripMenuItem.Text = "Recognize"
			Me.recognizeToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.TopLeft
			' 
			' liveRecognitionToolStripMenuItem
			' 
			Me.liveRecognitionToolStripMenuItem.Name = "liveRecognitionToolStripMenuItem"
			Me.liveRecognitionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
			Me.liveRecognitionToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
			Me.liveRecognitionToolStripMenuItem.Text = "Live recognition"
			Me.liveRecognitionToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.TopLeft
			' 
			' toolStripSeparator2
			' 
			Me.toolStripSeparator2.Name = "toolStripSeparator2"
			Me.toolStripSeparator2.Size = New System.Drawing.Size(193, 6)
			' 
			' exitToolStripMenuItem
			' 
			Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
			Me.exitToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
			Me.exitToolStripMenuItem.Text = "Exit"
			Me.exitToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.TopLeft
			' 
			' navigationToolStripMenuItem
			' 
			Me.navigationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.nextToolStripMenuItem, Me.previousToolStripMenuItem, Me.playToolStripMenuItem, Me.stopToolStripMenuItem})
			Me.navigationToolStripMenuItem.Name = "navigationToolStripMenuItem"
			Me.navigationToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
			Me.navigationToolStripMenuItem.Text = "Navigation"
			' 
			' nextToolStripMenuItem
			' 
			Me.nextToolStripMenuItem.Enabled = False
			Me.nextToolStripMenuItem.Name = "nextToolStripMenuItem"
			Me.nextToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
			Me.nextToolStripMenuItem.Text = "Next"
			' 
			' previousToolStripMenuItem
			' 
			Me.previousToolStripMenuItem.Enabled = False
			Me.previousToolStripMenuItem.Name = "previousToolStripMenuItem"
			Me.previousToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
			Me.previousToolStripMenuItem.Text = "Previous"
			' 
			' playToolStripMenuItem
			' 
			Me.playToolStripMenuItem.Enabled = False
			Me.playToolStripMenuItem.Name = "playToolStripMenuItem"
			Me.playToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
			Me.playToolStripMenuItem.Text = "Play"
			' 
			' stopToolStripMenuItem
			' 
			Me.stopToolStripMenuItem.Enabled = False
			Me.stopToolStripMenuItem.Name = "stopToolStripMenuItem"
			Me.stopToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
			Me.stopToolStripMenuItem.Text = "Stop"
			' 
			' toolsToolStripMenuItem
			' 
			Me.toolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.panToolToolStripMenuItem, Me.transformToolToolStripMenuItem, Me.createEditShapeToolToolStripMenuItem, Me.toolStripSeparator3, Me.markAsInvalidToolStripMenuItem, Me.reloadToolStripMenuItem, Me.toolStripSeparator4, Me.optionsToolStripMenuItem})
			Me.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem"
			Me.toolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
			Me.toolsToolStripMenuItem.Text = "Tools"
			' 
			' panToolToolStripMenuItem
			' 
			Me.panToolToolStripMenuItem.CheckOnClick = True
			Me.panToolToolStripMenuItem.Enabled = False
			Me.panToolToolStripMenuItem.Name = "panToolToolStripMenuItem"
			Me.panToolToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.panToolToolStripMenuItem.Text = "Pan Tool"
			' 
			' transformToolToolStripMenuItem
			' 
			Me.transformToolToolStripMenuItem.CheckOnClick = True
			Me.transformToolToolStripMenuItem.Enabled = False
			Me.transformToolToolStripMenuItem.Name = "transformToolToolStripMenuItem"
			Me.transformToolToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.transformToolToolStripMenuItem.Text = "Transform Tool"
			' 
			' createEditShapeToolToolStripMenuItem
			' 
			Me.createEditShapeToolToolStripMenuItem.CheckOnClick = True
			Me.createEditShapeToolToolStripMenuItem.Enabled = False
			Me.createEditShapeToolToolStripMenuItem.Name = "createEditShapeToolToolStripMenuItem"
			Me.createEditShapeToolToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.createEditShapeToolToolStripMenuItem.Text = "Create/Edit Shape Tool"
			' 
			' toolStripSeparator3
			' 
			Me.toolStripSeparator3.Name = "toolStripSeparator3"
			Me.toolStripSeparator3.Size = New System.Drawing.Size(192, 6)
			' 
			' markAsInvalidToolStripMenuItem
			' 
			Me.markAsInvalidToolStripMenuItem.Enabled = False
			Me.markAsInvalidToolStripMenuItem.Name = "markAsInvalidToolStripMenuItem"
			Me.markAsInvalidToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.markAsInvalidToolStripMenuItem.Text = "Mark as Invalid"
			' 
			' reloadToolStripMenuItem
			' 
			Me.reloadToolStripMenuItem.Enabled = False
			Me.reloadToolStripMenuItem.Name = "reloadToolStripMenuItem"
			Me.reloadToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.reloadToolStripMenuItem.Text = "Reload"
			' 
			' toolStripSeparator4
			' 
			Me.toolStripSeparator4.Name = "toolStripSeparator4"
			Me.toolStripSeparator4.Size = New System.Drawing.Size(192, 6)
			' 
			' optionsToolStripMenuItem
			' 
			Me.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem"
			Me.optionsToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
			Me.optionsToolStripMenuItem.Text = "Options"
			' 
			' databaseToolStripMenuItem
			' 
			Me.databaseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.addToDatabaseMenuItem, Me.removeFromDatabaseMenuItem, Me.clearDatabaseMenuItem})
			Me.databaseToolStripMenuItem.Name = "databaseToolStripMenuItem"
			Me.databaseToolStripMenuItem.Size = New System.Drawing.Size(67, 20)
			Me.databaseToolStripMenuItem.Text = "Database"
			' 
			' addToDatabaseMenuItem
			' 
			Me.addToDatabaseMenuItem.Enabled = False
			Me.addToDatabaseMenuItem.Name = "addToDatabaseMenuItem"
			Me.addToDatabaseMenuItem.Size = New System.Drawing.Size(197, 22)
			Me.addToDatabaseMenuItem.Text = "Add to Database"
			' 
			' removeFromDatabaseMenuItem
			' 
			Me.removeFromDatabaseMenuItem.Name = "removeFromDatabaseMenuItem"
			Me.removeFromDatabaseMenuItem.Size = New System.Drawing.Size(197, 22)
			Me.removeFromDatabaseMenuItem.Text = "Remove from Database"
			' 
			' clearDatabaseMenuItem
			' 
			Me.clearDatabaseMenuItem.Name = "clearDatabaseMenuItem"
			Me.clearDatabaseMenuItem.Size = New System.Drawing.Size(197, 22)
			Me.clearDatabaseMenuItem.Text = "Clear Database"
			' 
			' helpToolStripMenuItem
			' 
			Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aboutToolStripMenuItem})
			Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
			Me.helpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
			Me.helpToolStripMenuItem.Text = "Help"
			' 
			' aboutToolStripMenuItem
			' 
			Me.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem"
			Me.aboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
			Me.aboutToolStripMenuItem.Text = "About"
			' 
			' toolStripContainer1
			' 
			' 
			' toolStripContainer1.BottomToolStripPanel
			' 
			Me.toolStripContainer1.BottomToolStripPanel.Controls.Add(Me.toolStripHelpBox)
			' 
			' toolStripContainer1.ContentPanel
			' 
			Me.toolStripContainer1.ContentPanel.Controls.Add(Me.objectSelectionBox1)
			Me.toolStripContainer1.ContentPanel.Size = New System.Drawing.Size(919, 376)
			Me.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
			' 
			' toolStripContainer1.LeftToolStripPanel
			' 
			Me.toolStripContainer1.LeftToolStripPanel.Controls.Add(Me.toolStripTools)
			Me.toolStripContainer1.Location = New System.Drawing.Point(0, 24)
			Me.toolStripContainer1.Name = "toolStripContainer1"
			' 
			' toolStripContainer1.RightToolStripPanel
			' 
			Me.toolStripContainer1.RightToolStripPanel.Controls.Add(Me.toolStripModels)
			Me.toolStripContainer1.Size = New System.Drawing.Size(1013, 452)
			Me.toolStripContainer1.TabIndex = 2
			Me.toolStripContainer1.Text = "toolStripContainer1"
			' 
			' toolStripContainer1.TopToolStripPanel
			' 
			Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.toolStripFrameControl)
			Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.toolStripTasks)
			' 
			' toolStripHelpBox
			' 
			Me.toolStripHelpBox.Dock = System.Windows.Forms.DockStyle.None
			Me.toolStripHelpBox.Location = New System.Drawing.Point(3, 0)
			Me.toolStripHelpBox.Name = "toolStripHelpBox"
			Me.toolStripHelpBox.Size = New System.Drawing.Size(111, 25)
			Me.toolStripHelpBox.TabIndex = 0
			' 
			' objectSelectionBox1
			' 
			Me.objectSelectionBox1.AutoScroll = True
			Me.objectSelectionBox1.Controls.Add(Me.panelStopCapturing)
			Me.objectSelectionBox1.Dock = System.Windows.Forms.DockStyle.Fill
			Me.objectSelectionBox1.Location = New System.Drawing.Point(0, 0)
			Me.objectSelectionBox1.Name = "objectSelectionBox1"
			Me.objectSelectionBox1.Size = New System.Drawing.Size(919, 376)
			Me.objectSelectionBox1.TabIndex = 0
			Me.objectSelectionBox1.Task = Nothing
			Me.objectSelectionBox1.Tool = Nothing
			' 
			' panelStopCapturing
			' 
			Me.panelStopCapturing.Controls.Add(Me.label1)
			Me.panelStopCapturing.Controls.Add(Me.btnStopCapturing)
			Me.panelStopCapturing.Dock = System.Windows.Forms.DockStyle.Top
			Me.panelStopCapturing.Location = New System.Drawing.Point(0, 0)
			Me.panelStopCapturing.Name = "panelStopCapturing"
			Me.panelStopCapturing.Size = New System.Drawing.Size(919, 30)
			Me.panelStopCapturing.TabIndex = 0
			Me.panelStopCapturing.Visible = False
			' 
			' label1
			' 
			Me.label1.AutoSize = True
			Me.label1.Location = New System.Drawing.Point(4, 8)
			Me.label1.Name = "label1"
			Me.label1.Size = New System.Drawing.Size(219, 13)
			Me.label1.TabIndex = 1
			Me.label1.Text = "Click Finish Capture button to finish capturing"
			' 
			' btnStopCapturing
			' 
			Me.btnStopCapturing.Location = New System.Drawing.Point(321, 4)
			Me.btnStopCapturing.Name = "btnStopCapturing"
			Me.btnStopCapturing.Size = New System.Drawing.Size(105, 23)
			Me.btnStopCapturing.TabIndex = 0
			Me.btnStopCapturing.Text = "Finish Capturing"
			Me.btnStopCapturing.UseVisualStyleBackColor = True
			' 
			' toolStripTools
			' 
			Me.toolStripTools.Dock = System.Windows.Forms.DockStyle.None
			Me.toolStripTools.Enabled = False
			Me.toolStripTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripButtonPan, Me.toolStripButtonTransform, Me.toolStripButtonCreateEdit})
			Me.toolStripTools.Location = New System.Drawing.Point(0, 0)
			Me.toolStripTools.Name = "toolStripTools"
			Me.toolStripTools.Size = New System.Drawing.Size(24, 376)
			Me.toolStripTools.Stretch = True
			Me.toolStripTools.TabIndex = 0
			Me.toolStripTools.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
			' 
			' toolStripButtonPan
			' 
			Me.toolStripButtonPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonPan.Image = DirectCast(resources.GetObject("toolStripButtonPan.Image"), System.Drawing.Image)
			Me.toolStripButtonPan.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonPan.Name = "toolStripButtonPan"
			Me.toolStripButtonPan.Size = New System.Drawing.Size(22, 20)
			Me.toolStripButtonPan.Text = "Pan Tool"
			' 
			' toolStripButtonTransform
			' 
			Me.toolStripButtonTransform.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonTransform.Image = DirectCast(resources.GetObject("toolStripButtonTransform.Image"), System.Drawing.Image)
			Me.toolStripButtonTransform.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonTransform.Name = "toolStripButtonTransform"
			Me.toolStripButtonTransform.Size = New System.Drawing.Size(22, 20)
			Me.toolStripButtonTransform.Text = "Transform Tool"
			' 
			' toolStripButtonCreateEdit
			' 
			Me.toolStripButtonCreateEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonCreateEdit.Image = DirectCast(resources.GetObject("toolStripButtonCreateEdit.Image"), System.Drawing.Image)
			Me.toolStripButtonCreateEdit.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonCreateEdit.Name = "toolStripButtonCreateEdit"
			Me.toolStripButtonCreateEdit.Size = New System.Drawing.Size(22, 20)
			Me.toolStripButtonCreateEdit.Text = "Shape Edit Tool"
			' 
			' toolStripModels
			' 
			Me.toolStripModels.CanOverflow = False
			Me.toolStripModels.Dock = System.Windows.Forms.DockStyle.None
			Me.toolStripModels.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
			Me.toolStripModels.Location = New System.Drawing.Point(0, 0)
			Me.toolStripModels.MinimumSize = New System.Drawing.Size(70, 0)
			Me.toolStripModels.Name = "toolStripModels"
			Me.toolStripModels.Size = New System.Drawing.Size(70, 376)
			Me.toolStripModels.Stretch = True
			Me.toolStripModels.TabIndex = 0
			Me.toolStripModels.Text = "Database"
			' 
			' toolStripTasks
			' 
			Me.toolStripTasks.Dock = System.Windows.Forms.DockStyle.None
			Me.toolStripTasks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLabel1, Me.comboBoxImageSource, Me.toolStripButtonLearn, Me.toolStripButtonRecognize, Me.toolStripButtonLive})
			Me.toolStripTasks.Location = New System.Drawing.Point(3, 0)
			Me.toolStripTasks.Name = "toolStripTasks"
			Me.toolStripTasks.Size = New System.Drawing.Size(442, 25)
			Me.toolStripTasks.TabIndex = 0
			' 
			' toolStripLabel1
			' 
			Me.toolStripLabel1.Name = "toolStripLabel1"
			Me.toolStripLabel1.Size = New System.Drawing.Size(72, 22)
			Me.toolStripLabel1.Text = "Data source:"
			' 
			' comboBoxImageSource
			' 
			Me.comboBoxImageSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.comboBoxImageSource.Name = "comboBoxImageSource"
			Me.comboBoxImageSource.Size = New System.Drawing.Size(121, 25)
			' 
			' toolStripButtonLearn
			' 
			Me.toolStripButtonLearn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
			Me.toolStripButtonLearn.Image = DirectCast(resources.GetObject("toolStripButtonLearn.Image"), System.Drawing.Image)
			Me.toolStripButtonLearn.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonLearn.Name = "toolStripButtonLearn"
			Me.toolStripButtonLearn.Size = New System.Drawing.Size(47, 22)
			Me.toolStripButtonLearn.Text = "LEARN"
			' 
			' toolStripButtonRecognize
			' 
			Me.toolStripButtonRecognize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
			Me.toolStripButtonRecognize.Image = DirectCast(resources.GetObject("toolStripButtonRecognize.Image"), System.Drawing.Image)
			Me.toolStripButtonRecognize.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonRecognize.Name = "toolStripButtonRecognize"
			Me.toolStripButtonRecognize.Size = New System.Drawing.Size(74, 22)
			Me.toolStripButtonRecognize.Text = "RECOGNIZE"
			' 
			' toolStripButtonLive
			' 
			Me.toolStripButtonLive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
			Me.toolStripButtonLive.Image = DirectCast(resources.GetObject("toolStripButtonLive.Image"), System.Drawing.Image)
			Me.toolStripButtonLive.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonLive.Name = "toolStripButtonLive"
			Me.toolStripButtonLive.Size = New System.Drawing.Size(114, 22)
			Me.toolStripButtonLive.Text = "LIVE RECOGNITION"
			' 
			' toolStripFrameControl
			' 
			Me.toolStripFrameControl.Dock = System.Windows.Forms.DockStyle.None
			Me.toolStripFrameControl.Enabled = False
			Me.toolStripFrameControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripButton4, Me.toolStripNudFrameNumber, Me.toolStripButton5, Me.toolStripButtonPlay, Me.toolStripButtonStop, Me.toolStripButtonMarkInvalid, Me.toolStripButtonReload})
			Me.toolStripFrameControl.Location = New System.Drawing.Point(556, 0)
			Me.toolStripFrameControl.Name = "toolStripFrameControl"
			Me.toolStripFrameControl.Size = New System.Drawing.Size(191, 26)
			Me.toolStripFrameControl.TabIndex = 1
			' 
			' toolStripButton4
			' 
			Me.toolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButton4.Image = DirectCast(resources.GetObject("toolStripButton4.Image"), System.Drawing.Image)
			Me.toolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButton4.Name = "toolStripButton4"
			Me.toolStripButton4.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButton4.Text = "Previuos"
			' 
			' toolStripNudFrameNumber
			' 
			Me.toolStripNudFrameNumber.Name = "toolStripNudFrameNumber"
			Me.toolStripNudFrameNumber.Size = New System.Drawing.Size(41, 23)
			Me.toolStripNudFrameNumber.Text = "0"
			Me.toolStripNudFrameNumber.Value = New Decimal(New Integer() {0, 0, 0, 0})
			' 
			' toolStripButton5
			' 
			Me.toolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButton5.Image = DirectCast(resources.GetObject("toolStripButton5.Image"), System.Drawing.Image)
			Me.toolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButton5.Name = "toolStripButton5"
			Me.toolStripButton5.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButton5.Text = "Next"
			' 
			' toolStripButtonPlay
			' 
			Me.toolStripButtonPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonPlay.Image = DirectCast(resources.GetObject("toolStripButtonPlay.Image"), System.Drawing.Image)
			Me.toolStripButtonPlay.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonPlay.Name = "toolStripButtonPlay"
			Me.toolStripButtonPlay.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButtonPlay.Text = "Play"
			' 
			' toolStripButtonStop
			' 
			Me.toolStripButtonStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonStop.Image = DirectCast(resources.GetObject("toolStripButtonStop.Image"), System.Drawing.Image)
			Me.toolStripButtonStop.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonStop.Name = "toolStripButtonStop"
			Me.toolStripButtonStop.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButtonStop.Text = "Stop"
			' 
			' toolStripButtonMarkInvalid
			' 
			Me.toolStripButtonMarkInvalid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonMarkInvalid.Image = DirectCast(resources.GetObject("toolStripButtonMarkInvalid.Image"), System.Drawing.Image)
			Me.toolStripButtonMarkInvalid.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonMarkInvalid.Name = "toolStripButtonMarkInvalid"
			Me.toolStripButtonMarkInvalid.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButtonMarkInvalid.Text = "Mark as Invalid"
			' 
			' toolStripButtonReload
			' 
			Me.toolStripButtonReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
			Me.toolStripButtonReload.Image = DirectCast(resources.GetObject("toolStripButtonReload.Image"), System.Drawing.Image)
			Me.toolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
			Me.toolStripButtonReload.Name = "toolStripButtonReload"
			Me.toolStripButtonReload.Size = New System.Drawing.Size(23, 23)
			Me.toolStripButtonReload.Text = "Reload"
			' 
			' openFileDialog
			' 
			Me.openFileDialog.FileName = "openFileDialog"
			' 
			' saveFileDialog
			' 
			Me.saveFileDialog.Filter = "AVI Files|*.avi"
			' 
			' playTimer
			' 
			Me.playTimer.Interval = 500
			' 
			' toolStripStatusLabel1
			' 
			Me.toolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
			Me.toolStripStatusLabel1.Name = "toolStripStatusLabel1"
			Me.toolStripStatusLabel1.Size = New System.Drawing.Size(122, 19)
			Me.toolStripStatusLabel1.Text = "toolStripStatusLabel1"
			' 
			' statusStrip1
			' 
			Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripStatusLabel1, Me.tsLabelQuality})
			Me.statusStrip1.Location = New System.Drawing.Point(0, 476)
			Me.statusStrip1.Name = "statusStrip1"
			Me.statusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
			Me.statusStrip1.Size = New System.Drawing.Size(1013, 24)
			Me.statusStrip1.TabIndex = 1
			Me.statusStrip1.Text = "statusStrip1"
			' 
			' tsLabelQuality
			' 
			Me.tsLabelQuality.Name = "tsLabelQuality"
			Me.tsLabelQuality.Size = New System.Drawing.Size(0, 19)
			' 
			' MainForm
			' 
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.ClientSize = New System.Drawing.Size(1013, 500)
			Me.Controls.Add(Me.toolStripContainer1)
			Me.Controls.Add(Me.statusStrip1)
			Me.Controls.Add(Me.menuStrip1)
			Me.Icon = DirectCast(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.KeyPreview = True
			Me.MainMenuStrip = Me.menuStrip1
			Me.Name = "MainForm"
			Me.Text = "SentiSight Technology Sample"
			Me.menuStrip1.ResumeLayout(False)
			Me.menuStrip1.PerformLayout()
			Me.toolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
			Me.toolStripContainer1.BottomToolStripPanel.PerformLayout()
			Me.toolStripContainer1.ContentPanel.ResumeLayout(False)
			Me.toolStripContainer1.LeftToolStripPanel.ResumeLayout(False)
			Me.toolStripContainer1.LeftToolStripPanel.PerformLayout()
			Me.toolStripContainer1.RightToolStripPanel.ResumeLayout(False)
			Me.toolStripContainer1.RightToolStripPanel.PerformLayout()
			Me.toolStripContainer1.TopToolStripPanel.ResumeLayout(False)
			Me.toolStripContainer1.TopToolStripPanel.PerformLayout()
			Me.toolStripContainer1.ResumeLayout(False)
			Me.toolStripContainer1.PerformLayout()
			Me.objectSelectionBox1.ResumeLayout(False)
			Me.panelStopCapturing.ResumeLayout(False)
			Me.panelStopCapturing.PerformLayout()
			Me.toolStripTools.ResumeLayout(False)
			Me.toolStripTools.PerformLayout()
			Me.toolStripTasks.ResumeLayout(False)
			Me.toolStripTasks.PerformLayout()
			Me.toolStripFrameControl.ResumeLayout(False)
			Me.toolStripFrameControl.PerformLayout()
			Me.statusStrip1.ResumeLayout(False)
			Me.statusStrip1.PerformLayout()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

		Private menuStrip1 As System.Windows.Forms.MenuStrip
		Private fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private navigationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private databaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolStripContainer1 As System.Windows.Forms.ToolStripContainer
		Private toolStripHelpBox As System.Windows.Forms.ToolStrip
		Private toolStripModels As System.Windows.Forms.ToolStrip
		Private toolStripTasks As System.Windows.Forms.ToolStrip
		Private toolStripLabel1 As System.Windows.Forms.ToolStripLabel
		Private comboBoxImageSource As System.Windows.Forms.ToolStripComboBox
		Private WithEvents toolStripButtonLearn As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonRecognize As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonLive As System.Windows.Forms.ToolStripButton
		Private toolStripFrameControl As System.Windows.Forms.ToolStrip
		Private WithEvents toolStripButton4 As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButton5 As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonPlay As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonStop As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonMarkInvalid As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonReload As System.Windows.Forms.ToolStripButton

		Private WithEvents learnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents recognizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents liveRecognitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
		Private WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

		Private objectSelectionBox1 As ObjectSelectionBox
		Private WithEvents nextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents previousToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private playToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private stopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents panToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents transformToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents createEditShapeToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
		Private WithEvents markAsInvalidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents reloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
		Private WithEvents optionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents addToDatabaseMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents removeFromDatabaseMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private WithEvents clearDatabaseMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private openFileDialog As System.Windows.Forms.OpenFileDialog
		Private panelStopCapturing As System.Windows.Forms.Panel
		Private label1 As System.Windows.Forms.Label
		Private WithEvents btnStopCapturing As System.Windows.Forms.Button
		Private saveFileDialog As System.Windows.Forms.SaveFileDialog
		Private WithEvents playTimer As System.Windows.Forms.Timer
		Private toolStripTools As System.Windows.Forms.ToolStrip
		Private WithEvents toolStripButtonPan As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonTransform As System.Windows.Forms.ToolStripButton
		Private WithEvents toolStripButtonCreateEdit As System.Windows.Forms.ToolStripButton
		Private WithEvents aboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
		Private toolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
		Private statusStrip1 As System.Windows.Forms.StatusStrip
		Private WithEvents toolStripNudFrameNumber As ToolStripNumericUpDown
		Friend WithEvents tsLabelQuality As ToolStripStatusLabel

	End Class
End Namespace
