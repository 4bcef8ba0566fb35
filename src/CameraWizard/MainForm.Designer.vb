Partial Class MainForm
	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Windows Form Designer generated code"

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.menuStrip = New System.Windows.Forms.MenuStrip()
		Me.fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.toolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.optionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.wizardControl = New Neurotec.Samples.Controls.WizardControl()
		Me.wpSelectCamera = New System.Windows.Forms.TabPage()
		Me.pbSelectCamera = New System.Windows.Forms.PictureBox()
		Me.btnSelectCameraNext = New System.Windows.Forms.Button()
		Me.label1 = New System.Windows.Forms.Label()
		Me.listViewCameras = New System.Windows.Forms.ListView()
		Me.wpLearnHolderInstructions = New System.Windows.Forms.TabPage()
		Me.splitContainer1 = New System.Windows.Forms.SplitContainer()
		Me.label2 = New System.Windows.Forms.Label()
		Me.label3 = New System.Windows.Forms.Label()
		Me.btnHolderInstructionsNext = New System.Windows.Forms.Button()
		Me.wpLearnHolderBackground = New System.Windows.Forms.TabPage()
		Me.btnLearnBackgroundNext = New System.Windows.Forms.Button()
		Me.bvHolderBackground = New Neurotec.Samples.Controls.BitmapView()
		Me.label4 = New System.Windows.Forms.Label()
		Me.wpLearnHolder = New System.Windows.Forms.TabPage()
		Me.bvRawHolderView = New Neurotec.Samples.Controls.BitmapView()
		Me.lblHolderRemaining = New System.Windows.Forms.Label()
		Me.label10 = New System.Windows.Forms.Label()
		Me.bvHolderView = New Neurotec.Samples.Controls.BitmapView()
		Me.wpLearnModelInstructions = New System.Windows.Forms.TabPage()
		Me.label12 = New System.Windows.Forms.Label()
		Me.splitContainer2 = New System.Windows.Forms.SplitContainer()
		Me.label9 = New System.Windows.Forms.Label()
		Me.btnLearnModelNext = New System.Windows.Forms.Button()
		Me.wpLearnModelBackground = New System.Windows.Forms.TabPage()
		Me.bvModelBackground = New Neurotec.Samples.Controls.BitmapView()
		Me.label7 = New System.Windows.Forms.Label()
		Me.wpLearnModel = New System.Windows.Forms.TabPage()
		Me.bvRawModelView = New Neurotec.Samples.Controls.BitmapView()
		Me.lblModelRemaining = New System.Windows.Forms.Label()
		Me.bvModelView = New Neurotec.Samples.Controls.BitmapView()
		Me.label5 = New System.Windows.Forms.Label()
		Me.wpSaveModel = New System.Windows.Forms.TabPage()
		Me.buttonSetName = New System.Windows.Forms.Button()
		Me.btnLearnMore = New System.Windows.Forms.Button()
		Me.btnSaveModelNext = New System.Windows.Forms.Button()
		Me.labelNewModelName = New System.Windows.Forms.Label()
		Me.textBoxModelName = New System.Windows.Forms.TextBox()
		Me.lvModels = New System.Windows.Forms.ListView()
		Me.labelSaveModel = New System.Windows.Forms.Label()
		Me.wpRecognition = New System.Windows.Forms.TabPage()
		Me.textBoxRecognitionLog = New System.Windows.Forms.TextBox()
		Me.btnRecognitionLearnMore = New System.Windows.Forms.Button()
		Me.bvRecognition = New Neurotec.Samples.Controls.BitmapView()
		Me.label8 = New System.Windows.Forms.Label()
		Me.wpCameraNotFound = New System.Windows.Forms.TabPage()
		Me.pictureBox1 = New System.Windows.Forms.PictureBox()
		Me.label11 = New System.Windows.Forms.Label()
		Me.menuStrip.SuspendLayout()
		Me.wizardControl.SuspendLayout()
		Me.wpSelectCamera.SuspendLayout()
		DirectCast(Me.pbSelectCamera, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.wpLearnHolderInstructions.SuspendLayout()
		Me.splitContainer1.SuspendLayout()
		Me.wpLearnHolderBackground.SuspendLayout()
		Me.wpLearnHolder.SuspendLayout()
		Me.wpLearnModelInstructions.SuspendLayout()
		Me.splitContainer2.SuspendLayout()
		Me.wpLearnModelBackground.SuspendLayout()
		Me.wpLearnModel.SuspendLayout()
		Me.wpSaveModel.SuspendLayout()
		Me.wpRecognition.SuspendLayout()
		Me.wpCameraNotFound.SuspendLayout()
		DirectCast(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' menuStrip
		' 
		Me.menuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileToolStripMenuItem, Me.toolsToolStripMenuItem, Me.helpToolStripMenuItem})
		Me.menuStrip.Location = New System.Drawing.Point(0, 0)
		Me.menuStrip.Name = "menuStrip"
		Me.menuStrip.Size = New System.Drawing.Size(662, 24)
		Me.menuStrip.TabIndex = 6
		Me.menuStrip.Text = "menuStrip1"
		' 
		' fileToolStripMenuItem
		' 
		Me.fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.exitToolStripMenuItem})
		Me.fileToolStripMenuItem.Name = "fileToolStripMenuItem"
		Me.fileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
		Me.fileToolStripMenuItem.Text = "&File"
		' 
		' exitToolStripMenuItem
		' 
		Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
		Me.exitToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
		Me.exitToolStripMenuItem.Text = "E&xit"
		' 
		' toolsToolStripMenuItem
		' 
		Me.toolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.optionsToolStripMenuItem})
		Me.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem"
		Me.toolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
		Me.toolsToolStripMenuItem.Text = "&Tools"
		' 
		' optionsToolStripMenuItem
		' 
		Me.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem"
		Me.optionsToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
		Me.optionsToolStripMenuItem.Text = "&Options"
		' 
		' helpToolStripMenuItem
		' 
		Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aboutToolStripMenuItem})
		Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
		Me.helpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
		Me.helpToolStripMenuItem.Text = "&Help"
		' 
		' aboutToolStripMenuItem
		' 
		Me.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem"
		Me.aboutToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
		Me.aboutToolStripMenuItem.Text = "&About"
		' 
		' wizardControl
		' 
		Me.wizardControl.Controls.Add(Me.wpSelectCamera)
		Me.wizardControl.Controls.Add(Me.wpLearnHolderInstructions)
		Me.wizardControl.Controls.Add(Me.wpLearnHolderBackground)
		Me.wizardControl.Controls.Add(Me.wpLearnHolder)
		Me.wizardControl.Controls.Add(Me.wpLearnModelInstructions)
		Me.wizardControl.Controls.Add(Me.wpLearnModelBackground)
		Me.wizardControl.Controls.Add(Me.wpLearnModel)
		Me.wizardControl.Controls.Add(Me.wpSaveModel)
		Me.wizardControl.Controls.Add(Me.wpRecognition)
		Me.wizardControl.Controls.Add(Me.wpCameraNotFound)
		Me.wizardControl.Dock = System.Windows.Forms.DockStyle.Fill
		Me.wizardControl.HideTabs = True
		Me.wizardControl.Location = New System.Drawing.Point(0, 24)
		Me.wizardControl.Multiline = True
		Me.wizardControl.Name = "wizardControl"
		Me.wizardControl.SelectedIndex = 0
		Me.wizardControl.Size = New System.Drawing.Size(662, 392)
		Me.wizardControl.TabIndex = 5
		' 
		' wpSelectCamera
		' 
		Me.wpSelectCamera.Controls.Add(Me.pbSelectCamera)
		Me.wpSelectCamera.Controls.Add(Me.btnSelectCameraNext)
		Me.wpSelectCamera.Controls.Add(Me.label1)
		Me.wpSelectCamera.Controls.Add(Me.listViewCameras)
		Me.wpSelectCamera.Location = New System.Drawing.Point(0, 0)
		Me.wpSelectCamera.Name = "wpSelectCamera"
		Me.wpSelectCamera.Padding = New System.Windows.Forms.Padding(3)
		Me.wpSelectCamera.Size = New System.Drawing.Size(662, 392)
		Me.wpSelectCamera.TabIndex = 1
		Me.wpSelectCamera.UseVisualStyleBackColor = True
		' 
		' pbSelectCamera
		' 
		Me.pbSelectCamera.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.pbSelectCamera.BackgroundImage = My.Resources.Resources.webcam
		Me.pbSelectCamera.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.pbSelectCamera.Location = New System.Drawing.Point(17, 37)
		Me.pbSelectCamera.Name = "pbSelectCamera"
		Me.pbSelectCamera.Size = New System.Drawing.Size(314, 343)
		Me.pbSelectCamera.TabIndex = 3
		Me.pbSelectCamera.TabStop = False
		' 
		' btnSelectCameraNext
		' 
		Me.btnSelectCameraNext.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnSelectCameraNext.Enabled = False
		Me.btnSelectCameraNext.Location = New System.Drawing.Point(575, 8)
		Me.btnSelectCameraNext.Name = "btnSelectCameraNext"
		Me.btnSelectCameraNext.Size = New System.Drawing.Size(75, 23)
		Me.btnSelectCameraNext.TabIndex = 2
		Me.btnSelectCameraNext.Text = "Next"
		Me.btnSelectCameraNext.UseVisualStyleBackColor = True
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label1.Location = New System.Drawing.Point(12, 9)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(328, 25)
		Me.label1.TabIndex = 1
		Me.label1.Text = "Select camera from the list below"
		' 
		' listViewCameras
		' 
		Me.listViewCameras.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.listViewCameras.Location = New System.Drawing.Point(337, 37)
		Me.listViewCameras.MultiSelect = False
		Me.listViewCameras.Name = "listViewCameras"
		Me.listViewCameras.Size = New System.Drawing.Size(313, 343)
		Me.listViewCameras.TabIndex = 0
		Me.listViewCameras.UseCompatibleStateImageBehavior = False
		Me.listViewCameras.View = System.Windows.Forms.View.List
		' 
		' wpLearnHolderInstructions
		' 
		Me.wpLearnHolderInstructions.Controls.Add(Me.splitContainer1)
		Me.wpLearnHolderInstructions.Controls.Add(Me.label2)
		Me.wpLearnHolderInstructions.Controls.Add(Me.label3)
		Me.wpLearnHolderInstructions.Controls.Add(Me.btnHolderInstructionsNext)
		Me.wpLearnHolderInstructions.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnHolderInstructions.Name = "wpLearnHolderInstructions"
		Me.wpLearnHolderInstructions.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnHolderInstructions.TabIndex = 2
		Me.wpLearnHolderInstructions.Text = "tabPage1"
		Me.wpLearnHolderInstructions.UseVisualStyleBackColor = True
		' 
		' splitContainer1
		' 
		Me.splitContainer1.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.splitContainer1.Location = New System.Drawing.Point(3, 100)
		Me.splitContainer1.Name = "splitContainer1"
		' 
		' splitContainer1.Panel1
		' 
		Me.splitContainer1.Panel1.BackgroundImage = My.Resources.Resources.HandNoise
		Me.splitContainer1.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		' 
		' splitContainer1.Panel2
		' 
		Me.splitContainer1.Panel2.BackgroundImage = My.Resources.Resources.HandClear
		Me.splitContainer1.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.splitContainer1.Size = New System.Drawing.Size(656, 289)
		Me.splitContainer1.SplitterDistance = 326
		Me.splitContainer1.TabIndex = 6
		' 
		' label2
		' 
		Me.label2.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label2.Location = New System.Drawing.Point(12, 46)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(638, 51)
		Me.label2.TabIndex = 5
		Me.label2.Text = "SentiSight algorithm needs to learn your hand. In this step algorithm will remove background and learn your hand. Learnt hand model will be used in subsequent step."
		' 
		' label3
		' 
		Me.label3.AutoSize = True
		Me.label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label3.Location = New System.Drawing.Point(12, 9)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(548, 25)
		Me.label3.TabIndex = 2
		Me.label3.Text = "Hand learning process. To continue press ""Next"" button."
		' 
		' btnHolderInstructionsNext
		' 
		Me.btnHolderInstructionsNext.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnHolderInstructionsNext.Location = New System.Drawing.Point(575, 9)
		Me.btnHolderInstructionsNext.Name = "btnHolderInstructionsNext"
		Me.btnHolderInstructionsNext.Size = New System.Drawing.Size(75, 23)
		Me.btnHolderInstructionsNext.TabIndex = 0
		Me.btnHolderInstructionsNext.Text = "Next"
		Me.btnHolderInstructionsNext.UseVisualStyleBackColor = True
		' 
		' wpLearnHolderBackground
		' 
		Me.wpLearnHolderBackground.Controls.Add(Me.btnLearnBackgroundNext)
		Me.wpLearnHolderBackground.Controls.Add(Me.bvHolderBackground)
		Me.wpLearnHolderBackground.Controls.Add(Me.label4)
		Me.wpLearnHolderBackground.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnHolderBackground.Name = "wpLearnHolderBackground"
		Me.wpLearnHolderBackground.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnHolderBackground.TabIndex = 3
		Me.wpLearnHolderBackground.Text = "tabPage1"
		Me.wpLearnHolderBackground.UseVisualStyleBackColor = True
		' 
		' btnLearnBackgroundNext
		' 
		Me.btnLearnBackgroundNext.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnLearnBackgroundNext.Location = New System.Drawing.Point(575, 8)
		Me.btnLearnBackgroundNext.Name = "btnLearnBackgroundNext"
		Me.btnLearnBackgroundNext.Size = New System.Drawing.Size(75, 23)
		Me.btnLearnBackgroundNext.TabIndex = 4
		Me.btnLearnBackgroundNext.Text = "&Next"
		Me.btnLearnBackgroundNext.UseVisualStyleBackColor = True
		' 
		' bvHolderBackground
		' 
		Me.bvHolderBackground.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.bvHolderBackground.AutoScroll = True
		Me.bvHolderBackground.BackColor = System.Drawing.Color.Black
		Me.bvHolderBackground.Image = Nothing
		Me.bvHolderBackground.Location = New System.Drawing.Point(17, 37)
		Me.bvHolderBackground.Name = "bvHolderBackground"
		Me.bvHolderBackground.Size = New System.Drawing.Size(633, 343)
		Me.bvHolderBackground.TabIndex = 3
		' 
		' label4
		' 
		Me.label4.AutoSize = True
		Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label4.Location = New System.Drawing.Point(12, 9)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(374, 25)
		Me.label4.TabIndex = 2
		Me.label4.Text = "Point the camera to static background"
		' 
		' wpLearnHolder
		' 
		Me.wpLearnHolder.Controls.Add(Me.bvRawHolderView)
		Me.wpLearnHolder.Controls.Add(Me.lblHolderRemaining)
		Me.wpLearnHolder.Controls.Add(Me.label10)
		Me.wpLearnHolder.Controls.Add(Me.bvHolderView)
		Me.wpLearnHolder.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnHolder.Name = "wpLearnHolder"
		Me.wpLearnHolder.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnHolder.TabIndex = 4
		Me.wpLearnHolder.Text = "tabPage1"
		Me.wpLearnHolder.UseVisualStyleBackColor = True
		' 
		' bvRawHolderView
		' 
		Me.bvRawHolderView.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.bvRawHolderView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.bvRawHolderView.Image = Nothing
		Me.bvRawHolderView.Location = New System.Drawing.Point(500, 9)
		Me.bvRawHolderView.Name = "bvRawHolderView"
		Me.bvRawHolderView.Size = New System.Drawing.Size(150, 100)
		Me.bvRawHolderView.TabIndex = 1
		' 
		' lblHolderRemaining
		' 
		Me.lblHolderRemaining.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.lblHolderRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.lblHolderRemaining.Location = New System.Drawing.Point(12, 87)
		Me.lblHolderRemaining.Name = "lblHolderRemaining"
		Me.lblHolderRemaining.Size = New System.Drawing.Size(228, 25)
		Me.lblHolderRemaining.TabIndex = 3
		Me.lblHolderRemaining.Text = "Rotate holder in front of camera"
		' 
		' label10
		' 
		Me.label10.AutoSize = True
		Me.label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label10.Location = New System.Drawing.Point(12, 9)
		Me.label10.Name = "label10"
		Me.label10.Size = New System.Drawing.Size(133, 25)
		Me.label10.TabIndex = 3
		Me.label10.Text = "Learn holder"
		' 
		' bvHolderView
		' 
		Me.bvHolderView.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.bvHolderView.BackColor = System.Drawing.Color.Black
		Me.bvHolderView.Image = Nothing
		Me.bvHolderView.Location = New System.Drawing.Point(12, 115)
		Me.bvHolderView.Name = "bvHolderView"
		Me.bvHolderView.Size = New System.Drawing.Size(638, 265)
		Me.bvHolderView.TabIndex = 0
		' 
		' wpLearnModelInstructions
		' 
		Me.wpLearnModelInstructions.Controls.Add(Me.label12)
		Me.wpLearnModelInstructions.Controls.Add(Me.splitContainer2)
		Me.wpLearnModelInstructions.Controls.Add(Me.label9)
		Me.wpLearnModelInstructions.Controls.Add(Me.btnLearnModelNext)
		Me.wpLearnModelInstructions.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnModelInstructions.Name = "wpLearnModelInstructions"
		Me.wpLearnModelInstructions.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnModelInstructions.TabIndex = 5
		Me.wpLearnModelInstructions.Text = "tabPage1"
		Me.wpLearnModelInstructions.UseVisualStyleBackColor = True
		' 
		' label12
		' 
		Me.label12.AutoSize = True
		Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label12.Location = New System.Drawing.Point(11, 9)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(556, 25)
		Me.label12.TabIndex = 10
		Me.label12.Text = "Model learning process. To continue press ""Next"" button."
		' 
		' splitContainer2
		' 
		Me.splitContainer2.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.splitContainer2.Location = New System.Drawing.Point(3, 97)
		Me.splitContainer2.Name = "splitContainer2"
		' 
		' splitContainer2.Panel1
		' 
		Me.splitContainer2.Panel1.BackgroundImage = My.Resources.Resources.ObjectNoise
		Me.splitContainer2.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		' 
		' splitContainer2.Panel2
		' 
		Me.splitContainer2.Panel2.BackgroundImage = My.Resources.Resources.ObjectClear
		Me.splitContainer2.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.splitContainer2.Size = New System.Drawing.Size(656, 289)
		Me.splitContainer2.SplitterDistance = 326
		Me.splitContainer2.TabIndex = 9
		' 
		' label9
		' 
		Me.label9.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label9.Location = New System.Drawing.Point(12, 43)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(638, 51)
		Me.label9.TabIndex = 8
		Me.label9.Text = "Algorithm will remove background and your hand from image."
		' 
		' btnLearnModelNext
		' 
		Me.btnLearnModelNext.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnLearnModelNext.Location = New System.Drawing.Point(575, 9)
		Me.btnLearnModelNext.Name = "btnLearnModelNext"
		Me.btnLearnModelNext.Size = New System.Drawing.Size(75, 23)
		Me.btnLearnModelNext.TabIndex = 3
		Me.btnLearnModelNext.Text = "&Next"
		Me.btnLearnModelNext.UseVisualStyleBackColor = True
		' 
		' wpLearnModelBackground
		' 
		Me.wpLearnModelBackground.Controls.Add(Me.bvModelBackground)
		Me.wpLearnModelBackground.Controls.Add(Me.label7)
		Me.wpLearnModelBackground.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnModelBackground.Name = "wpLearnModelBackground"
		Me.wpLearnModelBackground.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnModelBackground.TabIndex = 10
		Me.wpLearnModelBackground.UseVisualStyleBackColor = True
		' 
		' bvModelBackground
		' 
		Me.bvModelBackground.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.bvModelBackground.AutoScroll = True
		Me.bvModelBackground.BackColor = System.Drawing.Color.Black
		Me.bvModelBackground.Image = Nothing
		Me.bvModelBackground.Location = New System.Drawing.Point(15, 37)
		Me.bvModelBackground.Name = "bvModelBackground"
		Me.bvModelBackground.Size = New System.Drawing.Size(635, 343)
		Me.bvModelBackground.TabIndex = 7
		' 
		' label7
		' 
		Me.label7.AutoSize = True
		Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label7.Location = New System.Drawing.Point(12, 9)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(215, 25)
		Me.label7.TabIndex = 2
		Me.label7.Text = "Learning background"
		' 
		' wpLearnModel
		' 
		Me.wpLearnModel.Controls.Add(Me.bvRawModelView)
		Me.wpLearnModel.Controls.Add(Me.lblModelRemaining)
		Me.wpLearnModel.Controls.Add(Me.bvModelView)
		Me.wpLearnModel.Controls.Add(Me.label5)
		Me.wpLearnModel.Location = New System.Drawing.Point(0, 0)
		Me.wpLearnModel.Name = "wpLearnModel"
		Me.wpLearnModel.Size = New System.Drawing.Size(662, 392)
		Me.wpLearnModel.TabIndex = 6
		Me.wpLearnModel.Text = "tabPage1"
		Me.wpLearnModel.UseVisualStyleBackColor = True
		' 
		' bvRawModelView
		' 
		Me.bvRawModelView.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.bvRawModelView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.bvRawModelView.Image = Nothing
		Me.bvRawModelView.Location = New System.Drawing.Point(500, 9)
		Me.bvRawModelView.Name = "bvRawModelView"
		Me.bvRawModelView.Size = New System.Drawing.Size(150, 100)
		Me.bvRawModelView.TabIndex = 5
		' 
		' lblModelRemaining
		' 
		Me.lblModelRemaining.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.lblModelRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.lblModelRemaining.Location = New System.Drawing.Point(13, 87)
		Me.lblModelRemaining.Name = "lblModelRemaining"
		Me.lblModelRemaining.Size = New System.Drawing.Size(228, 25)
		Me.lblModelRemaining.TabIndex = 6
		Me.lblModelRemaining.Text = "Rotate object in front of camera"
		' 
		' bvModelView
		' 
		Me.bvModelView.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.bvModelView.BackColor = System.Drawing.Color.Black
		Me.bvModelView.Image = Nothing
		Me.bvModelView.Location = New System.Drawing.Point(12, 115)
		Me.bvModelView.Name = "bvModelView"
		Me.bvModelView.Size = New System.Drawing.Size(638, 265)
		Me.bvModelView.TabIndex = 4
		' 
		' label5
		' 
		Me.label5.AutoSize = True
		Me.label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label5.Location = New System.Drawing.Point(12, 9)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(161, 25)
		Me.label5.TabIndex = 2
		Me.label5.Text = "Learning Model"
		' 
		' wpSaveModel
		' 
		Me.wpSaveModel.Controls.Add(Me.buttonSetName)
		Me.wpSaveModel.Controls.Add(Me.btnLearnMore)
		Me.wpSaveModel.Controls.Add(Me.btnSaveModelNext)
		Me.wpSaveModel.Controls.Add(Me.labelNewModelName)
		Me.wpSaveModel.Controls.Add(Me.textBoxModelName)
		Me.wpSaveModel.Controls.Add(Me.lvModels)
		Me.wpSaveModel.Controls.Add(Me.labelSaveModel)
		Me.wpSaveModel.Location = New System.Drawing.Point(0, 0)
		Me.wpSaveModel.Name = "wpSaveModel"
		Me.wpSaveModel.Size = New System.Drawing.Size(662, 392)
		Me.wpSaveModel.TabIndex = 7
		Me.wpSaveModel.UseVisualStyleBackColor = True
		' 
		' buttonSetName
		' 
		Me.buttonSetName.Location = New System.Drawing.Point(281, 57)
		Me.buttonSetName.Name = "buttonSetName"
		Me.buttonSetName.Size = New System.Drawing.Size(75, 23)
		Me.buttonSetName.TabIndex = 7
		Me.buttonSetName.Text = "Set Name"
		Me.buttonSetName.UseVisualStyleBackColor = True
		' 
		' btnLearnMore
		' 
		Me.btnLearnMore.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnLearnMore.Location = New System.Drawing.Point(494, 56)
		Me.btnLearnMore.Name = "btnLearnMore"
		Me.btnLearnMore.Size = New System.Drawing.Size(75, 23)
		Me.btnLearnMore.TabIndex = 6
		Me.btnLearnMore.Text = "Learn More"
		Me.btnLearnMore.UseVisualStyleBackColor = True
		' 
		' btnSaveModelNext
		' 
		Me.btnSaveModelNext.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnSaveModelNext.Location = New System.Drawing.Point(575, 57)
		Me.btnSaveModelNext.Name = "btnSaveModelNext"
		Me.btnSaveModelNext.Size = New System.Drawing.Size(75, 23)
		Me.btnSaveModelNext.TabIndex = 6
		Me.btnSaveModelNext.Text = "&Next"
		Me.btnSaveModelNext.UseVisualStyleBackColor = True
		' 
		' labelNewModelName
		' 
		Me.labelNewModelName.AutoSize = True
		Me.labelNewModelName.Location = New System.Drawing.Point(14, 43)
		Me.labelNewModelName.Name = "labelNewModelName"
		Me.labelNewModelName.Size = New System.Drawing.Size(65, 13)
		Me.labelNewModelName.TabIndex = 5
		Me.labelNewModelName.Text = "Model name"
		' 
		' textBoxModelName
		' 
		Me.textBoxModelName.Location = New System.Drawing.Point(17, 59)
		Me.textBoxModelName.Name = "textBoxModelName"
		Me.textBoxModelName.Size = New System.Drawing.Size(258, 20)
		Me.textBoxModelName.TabIndex = 4
		' 
		' lvModels
		' 
		Me.lvModels.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.lvModels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvModels.Location = New System.Drawing.Point(17, 86)
		Me.lvModels.Name = "lvModels"
		Me.lvModels.Size = New System.Drawing.Size(633, 294)
		Me.lvModels.TabIndex = 3
		Me.lvModels.UseCompatibleStateImageBehavior = False
		Me.lvModels.View = System.Windows.Forms.View.List
		' 
		' labelSaveModel
		' 
		Me.labelSaveModel.AutoSize = True
		Me.labelSaveModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.labelSaveModel.Location = New System.Drawing.Point(12, 9)
		Me.labelSaveModel.Name = "labelSaveModel"
		Me.labelSaveModel.Size = New System.Drawing.Size(126, 25)
		Me.labelSaveModel.TabIndex = 2
		Me.labelSaveModel.Text = "Save Model"
		' 
		' wpRecognition
		' 
		Me.wpRecognition.Controls.Add(Me.textBoxRecognitionLog)
		Me.wpRecognition.Controls.Add(Me.btnRecognitionLearnMore)
		Me.wpRecognition.Controls.Add(Me.bvRecognition)
		Me.wpRecognition.Controls.Add(Me.label8)
		Me.wpRecognition.Location = New System.Drawing.Point(0, 0)
		Me.wpRecognition.Name = "wpRecognition"
		Me.wpRecognition.Size = New System.Drawing.Size(662, 392)
		Me.wpRecognition.TabIndex = 8
		Me.wpRecognition.Text = "tabPage1"
		Me.wpRecognition.UseVisualStyleBackColor = True
		' 
		' textBoxRecognitionLog
		' 
		Me.textBoxRecognitionLog.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.textBoxRecognitionLog.Location = New System.Drawing.Point(12, 181)
		Me.textBoxRecognitionLog.Multiline = True
		Me.textBoxRecognitionLog.Name = "textBoxRecognitionLog"
		Me.textBoxRecognitionLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxRecognitionLog.Size = New System.Drawing.Size(638, 199)
		Me.textBoxRecognitionLog.TabIndex = 6
		' 
		' btnRecognitionLearnMore
		' 
		Me.btnRecognitionLearnMore.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		Me.btnRecognitionLearnMore.Location = New System.Drawing.Point(575, 9)
		Me.btnRecognitionLearnMore.Name = "btnRecognitionLearnMore"
		Me.btnRecognitionLearnMore.Size = New System.Drawing.Size(75, 23)
		Me.btnRecognitionLearnMore.TabIndex = 5
		Me.btnRecognitionLearnMore.Text = "Learn More"
		Me.btnRecognitionLearnMore.UseVisualStyleBackColor = True
		' 
		' bvRecognition
		' 
		Me.bvRecognition.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.bvRecognition.BackColor = System.Drawing.Color.Black
		Me.bvRecognition.Image = Nothing
		Me.bvRecognition.Location = New System.Drawing.Point(12, 37)
		Me.bvRecognition.Name = "bvRecognition"
		Me.bvRecognition.Size = New System.Drawing.Size(638, 138)
		Me.bvRecognition.TabIndex = 3
		' 
		' label8
		' 
		Me.label8.AutoSize = True
		Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label8.Location = New System.Drawing.Point(12, 9)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(126, 25)
		Me.label8.TabIndex = 2
		Me.label8.Text = "Recognition"
		' 
		' wpCameraNotFound
		' 
		Me.wpCameraNotFound.Controls.Add(Me.pictureBox1)
		Me.wpCameraNotFound.Controls.Add(Me.label11)
		Me.wpCameraNotFound.Location = New System.Drawing.Point(0, 0)
		Me.wpCameraNotFound.Name = "wpCameraNotFound"
		Me.wpCameraNotFound.Size = New System.Drawing.Size(662, 392)
		Me.wpCameraNotFound.TabIndex = 9
		Me.wpCameraNotFound.UseVisualStyleBackColor = True
		' 
		' pictureBox1
		' 
		Me.pictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
		Me.pictureBox1.BackgroundImage = My.Resources.Resources.noConnection
		Me.pictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.pictureBox1.InitialImage = Nothing
		Me.pictureBox1.Location = New System.Drawing.Point(12, 55)
		Me.pictureBox1.Name = "pictureBox1"
		Me.pictureBox1.Size = New System.Drawing.Size(638, 325)
		Me.pictureBox1.TabIndex = 5
		Me.pictureBox1.TabStop = False
		' 
		' label11
		' 
		Me.label11.AutoSize = True
		Me.label11.Dock = System.Windows.Forms.DockStyle.Top
		Me.label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 36F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label11.Location = New System.Drawing.Point(0, 0)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(496, 55)
		Me.label11.TabIndex = 4
		Me.label11.Text = "No camera connected"
		' 
		' MainForm
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(662, 416)
		Me.Controls.Add(Me.wizardControl)
		Me.Controls.Add(Me.menuStrip)
		Me.Icon = DirectCast(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MainMenuStrip = Me.menuStrip
		Me.MinimumSize = New System.Drawing.Size(670, 450)
		Me.Name = "MainForm"
		Me.Text = "SentiSight Technology Sample"
		Me.menuStrip.ResumeLayout(False)
		Me.menuStrip.PerformLayout()
		Me.wizardControl.ResumeLayout(False)
		Me.wpSelectCamera.ResumeLayout(False)
		Me.wpSelectCamera.PerformLayout()
		DirectCast(Me.pbSelectCamera, System.ComponentModel.ISupportInitialize).EndInit()
		Me.wpLearnHolderInstructions.ResumeLayout(False)
		Me.wpLearnHolderInstructions.PerformLayout()
		Me.splitContainer1.ResumeLayout(False)
		Me.wpLearnHolderBackground.ResumeLayout(False)
		Me.wpLearnHolderBackground.PerformLayout()
		Me.wpLearnHolder.ResumeLayout(False)
		Me.wpLearnHolder.PerformLayout()
		Me.wpLearnModelInstructions.ResumeLayout(False)
		Me.wpLearnModelInstructions.PerformLayout()
		Me.splitContainer2.ResumeLayout(False)
		Me.wpLearnModelBackground.ResumeLayout(False)
		Me.wpLearnModelBackground.PerformLayout()
		Me.wpLearnModel.ResumeLayout(False)
		Me.wpLearnModel.PerformLayout()
		Me.wpSaveModel.ResumeLayout(False)
		Me.wpSaveModel.PerformLayout()
		Me.wpRecognition.ResumeLayout(False)
		Me.wpRecognition.PerformLayout()
		Me.wpCameraNotFound.ResumeLayout(False)
		Me.wpCameraNotFound.PerformLayout()
		DirectCast(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	#End Region

	Private wizardControl As Neurotec.Samples.Controls.WizardControl
	Private WithEvents wpSelectCamera As TabPage
	Private wpLearnHolderInstructions As TabPage
	Private wpLearnHolderBackground As TabPage
	Private wpLearnHolder As TabPage
	Private wpLearnModelInstructions As TabPage
	Private wpLearnModel As TabPage
	Private WithEvents listViewCameras As ListView
	Private WithEvents wpSaveModel As TabPage
	Private wpRecognition As TabPage
	Private wpCameraNotFound As TabPage
	Private label1 As Label
	Private WithEvents btnSelectCameraNext As Button
	Private pbSelectCamera As PictureBox
	Private wpLearnModelBackground As TabPage
	Private WithEvents btnHolderInstructionsNext As Button
	Private label3 As Label
	Private label4 As Label
	Private label7 As Label
	Private label5 As Label
	Private labelSaveModel As Label
	Private label8 As Label
	Private bvHolderBackground As Neurotec.Samples.Controls.BitmapView
	Private bvHolderView As Neurotec.Samples.Controls.BitmapView
	Private label10 As Label
	Private bvRawHolderView As Neurotec.Samples.Controls.BitmapView
	Private menuStrip As MenuStrip
	Private fileToolStripMenuItem As ToolStripMenuItem
	Private WithEvents exitToolStripMenuItem As ToolStripMenuItem
	Private toolsToolStripMenuItem As ToolStripMenuItem
	Private WithEvents optionsToolStripMenuItem As ToolStripMenuItem
	Private helpToolStripMenuItem As ToolStripMenuItem
	Private WithEvents aboutToolStripMenuItem As ToolStripMenuItem
	Private lblHolderRemaining As Label
	Private bvRawModelView As Neurotec.Samples.Controls.BitmapView
	Private lblModelRemaining As Label
	Private bvModelView As Neurotec.Samples.Controls.BitmapView
	Private bvModelBackground As Neurotec.Samples.Controls.BitmapView
	Private WithEvents btnLearnModelNext As Button
	Private WithEvents btnLearnMore As Button

	Private WithEvents btnSaveModelNext As Button
	Private labelNewModelName As Label
	Private textBoxModelName As TextBox
	Private lvModels As ListView
	Private bvRecognition As Neurotec.Samples.Controls.BitmapView
	Private WithEvents btnRecognitionLearnMore As Button
	Private textBoxRecognitionLog As TextBox
	Private WithEvents btnLearnBackgroundNext As Button
	Private label11 As Label
	Private pictureBox1 As PictureBox
	Private WithEvents buttonSetName As Button
	Private label2 As Label
	Private splitContainer1 As System.Windows.Forms.SplitContainer
	Private splitContainer2 As System.Windows.Forms.SplitContainer
	Private label9 As System.Windows.Forms.Label
	Private label12 As System.Windows.Forms.Label
End Class
