Namespace Forms

Partial Class SelectCameraForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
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
		Me.label1 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.cbCameras = New System.Windows.Forms.ComboBox()
		Me.btnCameraSelectOK = New System.Windows.Forms.Button()
		Me.btnCameraSelectCancel = New System.Windows.Forms.Button()
		Me.cbFormat = New System.Windows.Forms.ComboBox()
		Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
		Me.panel = New System.Windows.Forms.Panel()
		Me.pbPreview = New System.Windows.Forms.PictureBox()
		Me.panel.SuspendLayout()
		CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'label1
		'
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(12, 9)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(46, 13)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Camera:"
		'
		'label2
		'
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(12, 39)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(72, 13)
		Me.label2.TabIndex = 0
		Me.label2.Text = "Configuration:"
		'
		'cbCameras
		'
		Me.cbCameras.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbCameras.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbCameras.FormattingEnabled = True
		Me.cbCameras.Location = New System.Drawing.Point(90, 12)
		Me.cbCameras.Name = "cbCameras"
		Me.cbCameras.Size = New System.Drawing.Size(369, 21)
		Me.cbCameras.TabIndex = 1
		'
		'btnCameraSelectOK
		'
		Me.btnCameraSelectOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCameraSelectOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnCameraSelectOK.Location = New System.Drawing.Point(384, 350)
		Me.btnCameraSelectOK.Name = "btnCameraSelectOK"
		Me.btnCameraSelectOK.Size = New System.Drawing.Size(75, 23)
		Me.btnCameraSelectOK.TabIndex = 3
		Me.btnCameraSelectOK.Text = "&OK"
		Me.btnCameraSelectOK.UseVisualStyleBackColor = True
		'
		'btnCameraSelectCancel
		'
		Me.btnCameraSelectCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnCameraSelectCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCameraSelectCancel.Location = New System.Drawing.Point(12, 350)
		Me.btnCameraSelectCancel.Name = "btnCameraSelectCancel"
		Me.btnCameraSelectCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCameraSelectCancel.TabIndex = 3
		Me.btnCameraSelectCancel.Text = "&Cancel"
		Me.btnCameraSelectCancel.UseVisualStyleBackColor = True
		'
		'cbFormat
		'
		Me.cbFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbFormat.FormattingEnabled = True
		Me.cbFormat.Location = New System.Drawing.Point(90, 36)
		Me.cbFormat.Name = "cbFormat"
		Me.cbFormat.Size = New System.Drawing.Size(369, 21)
		Me.cbFormat.TabIndex = 4
		'
		'BackgroundWorker
		'
		Me.BackgroundWorker.WorkerSupportsCancellation = True
		'
		'panel
		'
		Me.panel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.panel.AutoScroll = True
		Me.panel.Controls.Add(Me.pbPreview)
		Me.panel.Location = New System.Drawing.Point(15, 63)
		Me.panel.Name = "panel"
		Me.panel.Size = New System.Drawing.Size(444, 281)
		Me.panel.TabIndex = 5
		'
		'pbPreview
		'
		Me.pbPreview.Location = New System.Drawing.Point(0, 0)
		Me.pbPreview.Name = "pbPreview"
		Me.pbPreview.Size = New System.Drawing.Size(441, 278)
		Me.pbPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.pbPreview.TabIndex = 0
		Me.pbPreview.TabStop = False
		'
		'SelectCameraForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(471, 385)
		Me.Controls.Add(Me.panel)
		Me.Controls.Add(Me.cbFormat)
		Me.Controls.Add(Me.btnCameraSelectCancel)
		Me.Controls.Add(Me.btnCameraSelectOK)
		Me.Controls.Add(Me.cbCameras)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.MinimumSize = New System.Drawing.Size(330, 250)
		Me.Name = "SelectCameraForm"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = "Camera Configuration"
		Me.panel.ResumeLayout(False)
		CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	#End Region

	Private label1 As System.Windows.Forms.Label
	Private label2 As System.Windows.Forms.Label
	Private WithEvents cbCameras As System.Windows.Forms.ComboBox
	Private WithEvents btnCameraSelectOK As System.Windows.Forms.Button
	Private WithEvents btnCameraSelectCancel As System.Windows.Forms.Button
	Private WithEvents cbFormat As System.Windows.Forms.ComboBox
	Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
	Friend WithEvents panel As System.Windows.Forms.Panel
	Friend WithEvents pbPreview As System.Windows.Forms.PictureBox
End Class

End Namespace
