namespace Neurotec.Samples.Forms
{
	partial class OptionsForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionsForm));
			this.generalGroupBox = new System.Windows.Forms.GroupBox();
			this.nudNumberOfThreads = new System.Windows.Forms.NumericUpDown();
			this.comboTransformType = new System.Windows.Forms.ComboBox();
			this.label17 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.cboxUseTracking = new System.Windows.Forms.CheckBox();
			this.comboRecSpeeds = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.cboxMaskEnhancement = new System.Windows.Forms.CheckBox();
			this.label2 = new System.Windows.Forms.Label();
			this.matchingThresholdUpDown = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.genThresholdUpDown = new System.Windows.Forms.NumericUpDown();
			this.label8 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.autoGenThresholdBox = new System.Windows.Forms.CheckBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.btnInactiveShapeColor = new System.Windows.Forms.Button();
			this.label11 = new System.Windows.Forms.Label();
			this.btnActiveShapeColor = new System.Windows.Forms.Button();
			this.label10 = new System.Windows.Forms.Label();
			this.colorDialog1 = new System.Windows.Forms.ColorDialog();
			this.btnOk = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnReset = new System.Windows.Forms.Button();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.chbLearnUseColorInfo = new System.Windows.Forms.CheckBox();
			this.nudLrnImageRescaleFactor = new System.Windows.Forms.NumericUpDown();
			this.label13 = new System.Windows.Forms.Label();
			this.nudLrnShapeScalingLevel = new System.Windows.Forms.NumericUpDown();
			this.label12 = new System.Windows.Forms.Label();
			this.comboLrnFeatureType = new System.Windows.Forms.ComboBox();
			this.label7 = new System.Windows.Forms.Label();
			this.comboLearningModes = new System.Windows.Forms.ComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.chbRecUseColorInfo = new System.Windows.Forms.CheckBox();
			this.nudRecognitionPeriod = new System.Windows.Forms.NumericUpDown();
			this.label18 = new System.Windows.Forms.Label();
			this.nudRecImageRescaleFactor = new System.Windows.Forms.NumericUpDown();
			this.label14 = new System.Windows.Forms.Label();
			this.nudRecShapeScalingLevel = new System.Windows.Forms.NumericUpDown();
			this.label15 = new System.Windows.Forms.Label();
			this.comboRecFeatureType = new System.Windows.Forms.ComboBox();
			this.label16 = new System.Windows.Forms.Label();
			this.generalGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudNumberOfThreads)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.matchingThresholdUpDown)).BeginInit();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.genThresholdUpDown)).BeginInit();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudLrnImageRescaleFactor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nudLrnShapeScalingLevel)).BeginInit();
			this.groupBox4.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudRecognitionPeriod)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nudRecImageRescaleFactor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nudRecShapeScalingLevel)).BeginInit();
			this.SuspendLayout();
			// 
			// generalGroupBox
			// 
			this.generalGroupBox.Controls.Add(this.nudNumberOfThreads);
			this.generalGroupBox.Controls.Add(this.comboTransformType);
			this.generalGroupBox.Controls.Add(this.label17);
			this.generalGroupBox.Controls.Add(this.label5);
			this.generalGroupBox.Controls.Add(this.label4);
			this.generalGroupBox.Controls.Add(this.cboxUseTracking);
			this.generalGroupBox.Controls.Add(this.comboRecSpeeds);
			this.generalGroupBox.Controls.Add(this.label3);
			this.generalGroupBox.Controls.Add(this.cboxMaskEnhancement);
			this.generalGroupBox.Controls.Add(this.label2);
			this.generalGroupBox.Controls.Add(this.matchingThresholdUpDown);
			this.generalGroupBox.Controls.Add(this.label1);
			this.generalGroupBox.Location = new System.Drawing.Point(12, 12);
			this.generalGroupBox.Name = "generalGroupBox";
			this.generalGroupBox.Size = new System.Drawing.Size(325, 167);
			this.generalGroupBox.TabIndex = 0;
			this.generalGroupBox.TabStop = false;
			this.generalGroupBox.Text = "General";
			// 
			// nudNumberOfThreads
			// 
			this.nudNumberOfThreads.Location = new System.Drawing.Point(154, 139);
			this.nudNumberOfThreads.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
			this.nudNumberOfThreads.Name = "nudNumberOfThreads";
			this.nudNumberOfThreads.Size = new System.Drawing.Size(78, 20);
			this.nudNumberOfThreads.TabIndex = 8;
			this.nudNumberOfThreads.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// comboTransformType
			// 
			this.comboTransformType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboTransformType.FormattingEnabled = true;
			this.comboTransformType.Location = new System.Drawing.Point(154, 106);
			this.comboTransformType.Name = "comboTransformType";
			this.comboTransformType.Size = new System.Drawing.Size(78, 21);
			this.comboTransformType.TabIndex = 7;
			// 
			// label17
			// 
			this.label17.AutoSize = true;
			this.label17.Location = new System.Drawing.Point(2, 141);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(145, 13);
			this.label17.TabIndex = 11;
			this.label17.Text = "Number of CPU cores to use:";
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(67, 109);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(80, 13);
			this.label5.TabIndex = 9;
			this.label5.Text = "Transform type:";
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Location = new System.Drawing.Point(77, 87);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(70, 13);
			this.label4.TabIndex = 8;
			this.label4.Text = "Use tracking:";
			// 
			// cboxUseTracking
			// 
			this.cboxUseTracking.AutoSize = true;
			this.cboxUseTracking.Location = new System.Drawing.Point(153, 87);
			this.cboxUseTracking.Name = "cboxUseTracking";
			this.cboxUseTracking.Size = new System.Drawing.Size(15, 14);
			this.cboxUseTracking.TabIndex = 6;
			this.cboxUseTracking.UseVisualStyleBackColor = true;
			// 
			// comboRecSpeeds
			// 
			this.comboRecSpeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboRecSpeeds.FormattingEnabled = true;
			this.comboRecSpeeds.Location = new System.Drawing.Point(153, 60);
			this.comboRecSpeeds.Name = "comboRecSpeeds";
			this.comboRecSpeeds.Size = new System.Drawing.Size(78, 21);
			this.comboRecSpeeds.TabIndex = 5;
			this.comboRecSpeeds.SelectedIndexChanged += new System.EventHandler(this.ComboRecSpeedsSelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(48, 63);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(99, 13);
			this.label3.TabIndex = 5;
			this.label3.Text = "Recognition speed:";
			// 
			// cboxMaskEnhancement
			// 
			this.cboxMaskEnhancement.AutoSize = true;
			this.cboxMaskEnhancement.Location = new System.Drawing.Point(154, 40);
			this.cboxMaskEnhancement.Name = "cboxMaskEnhancement";
			this.cboxMaskEnhancement.Size = new System.Drawing.Size(15, 14);
			this.cboxMaskEnhancement.TabIndex = 4;
			this.cboxMaskEnhancement.UseVisualStyleBackColor = true;
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(3, 40);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(144, 13);
			this.label2.TabIndex = 3;
			this.label2.Text = "Enable mask enhancements:";
			// 
			// matchingThresholdUpDown
			// 
			this.matchingThresholdUpDown.Location = new System.Drawing.Point(154, 14);
			this.matchingThresholdUpDown.Name = "matchingThresholdUpDown";
			this.matchingThresholdUpDown.Size = new System.Drawing.Size(120, 20);
			this.matchingThresholdUpDown.TabIndex = 3;
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(47, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(100, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "Matching threshold:";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.genThresholdUpDown);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.autoGenThresholdBox);
			this.groupBox1.Location = new System.Drawing.Point(12, 182);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(325, 70);
			this.groupBox1.TabIndex = 1;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Generalization";
			// 
			// genThresholdUpDown
			// 
			this.genThresholdUpDown.Location = new System.Drawing.Point(154, 36);
			this.genThresholdUpDown.Name = "genThresholdUpDown";
			this.genThresholdUpDown.Size = new System.Drawing.Size(120, 20);
			this.genThresholdUpDown.TabIndex = 10;
			// 
			// label8
			// 
			this.label8.AutoSize = true;
			this.label8.Location = new System.Drawing.Point(76, 16);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(72, 13);
			this.label8.TabIndex = 16;
			this.label8.Text = "Auto treshlod:";
			// 
			// label9
			// 
			this.label9.AutoSize = true;
			this.label9.Location = new System.Drawing.Point(26, 38);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(123, 13);
			this.label9.TabIndex = 13;
			this.label9.Text = "Generalization threshold:";
			// 
			// autoGenThresholdBox
			// 
			this.autoGenThresholdBox.AutoSize = true;
			this.autoGenThresholdBox.Location = new System.Drawing.Point(155, 16);
			this.autoGenThresholdBox.Name = "autoGenThresholdBox";
			this.autoGenThresholdBox.Size = new System.Drawing.Size(15, 14);
			this.autoGenThresholdBox.TabIndex = 9;
			this.autoGenThresholdBox.UseVisualStyleBackColor = true;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.btnInactiveShapeColor);
			this.groupBox2.Controls.Add(this.label11);
			this.groupBox2.Controls.Add(this.btnActiveShapeColor);
			this.groupBox2.Controls.Add(this.label10);
			this.groupBox2.Location = new System.Drawing.Point(12, 258);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(325, 81);
			this.groupBox2.TabIndex = 2;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Colors";
			// 
			// btnInactiveShapeColor
			// 
			this.btnInactiveShapeColor.BackColor = System.Drawing.Color.Yellow;
			this.btnInactiveShapeColor.Location = new System.Drawing.Point(154, 47);
			this.btnInactiveShapeColor.Name = "btnInactiveShapeColor";
			this.btnInactiveShapeColor.Size = new System.Drawing.Size(26, 27);
			this.btnInactiveShapeColor.TabIndex = 12;
			this.btnInactiveShapeColor.UseVisualStyleBackColor = false;
			this.btnInactiveShapeColor.Click += new System.EventHandler(this.BtnInactiveShapeColorClick);
			// 
			// label11
			// 
			this.label11.AutoSize = true;
			this.label11.Location = new System.Drawing.Point(43, 54);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(106, 13);
			this.label11.TabIndex = 15;
			this.label11.Text = "Inactive shape color:";
			// 
			// btnActiveShapeColor
			// 
			this.btnActiveShapeColor.BackColor = System.Drawing.Color.Lime;
			this.btnActiveShapeColor.Location = new System.Drawing.Point(154, 11);
			this.btnActiveShapeColor.Name = "btnActiveShapeColor";
			this.btnActiveShapeColor.Size = new System.Drawing.Size(26, 27);
			this.btnActiveShapeColor.TabIndex = 11;
			this.btnActiveShapeColor.UseVisualStyleBackColor = false;
			this.btnActiveShapeColor.Click += new System.EventHandler(this.BtnActiveShapeColorClick);
			// 
			// label10
			// 
			this.label10.AutoSize = true;
			this.label10.Location = new System.Drawing.Point(50, 18);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(98, 13);
			this.label10.TabIndex = 13;
			this.label10.Text = "Active shape color:";
			// 
			// btnOk
			// 
			this.btnOk.Location = new System.Drawing.Point(201, 345);
			this.btnOk.Name = "btnOk";
			this.btnOk.Size = new System.Drawing.Size(75, 23);
			this.btnOk.TabIndex = 0;
			this.btnOk.Text = "&OK";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.BtnOkClick);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(297, 345);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 1;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(392, 345);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(75, 23);
			this.btnReset.TabIndex = 2;
			this.btnReset.Text = "&Reset";
			this.btnReset.UseVisualStyleBackColor = true;
			this.btnReset.Click += new System.EventHandler(this.BtnResetClick);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.chbLearnUseColorInfo);
			this.groupBox3.Controls.Add(this.nudLrnImageRescaleFactor);
			this.groupBox3.Controls.Add(this.label13);
			this.groupBox3.Controls.Add(this.nudLrnShapeScalingLevel);
			this.groupBox3.Controls.Add(this.label12);
			this.groupBox3.Controls.Add(this.comboLrnFeatureType);
			this.groupBox3.Controls.Add(this.label7);
			this.groupBox3.Controls.Add(this.comboLearningModes);
			this.groupBox3.Controls.Add(this.label6);
			this.groupBox3.Location = new System.Drawing.Point(343, 15);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(325, 161);
			this.groupBox3.TabIndex = 6;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Learning";
			// 
			// chbLearnUseColorInfo
			// 
			this.chbLearnUseColorInfo.AutoSize = true;
			this.chbLearnUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.chbLearnUseColorInfo.Location = new System.Drawing.Point(49, 134);
			this.chbLearnUseColorInfo.Name = "chbLearnUseColorInfo";
			this.chbLearnUseColorInfo.Size = new System.Drawing.Size(125, 17);
			this.chbLearnUseColorInfo.TabIndex = 26;
			this.chbLearnUseColorInfo.Text = "Use color information";
			this.chbLearnUseColorInfo.UseVisualStyleBackColor = true;
			// 
			// nudLrnImageRescaleFactor
			// 
			this.nudLrnImageRescaleFactor.DecimalPlaces = 2;
			this.nudLrnImageRescaleFactor.Location = new System.Drawing.Point(162, 102);
			this.nudLrnImageRescaleFactor.Maximum = new decimal(new int[] {
            5,
            0,
            0,
            0});
			this.nudLrnImageRescaleFactor.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			this.nudLrnImageRescaleFactor.Name = "nudLrnImageRescaleFactor";
			this.nudLrnImageRescaleFactor.Size = new System.Drawing.Size(78, 20);
			this.nudLrnImageRescaleFactor.TabIndex = 16;
			this.nudLrnImageRescaleFactor.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// label13
			// 
			this.label13.AutoSize = true;
			this.label13.Location = new System.Drawing.Point(50, 104);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(106, 13);
			this.label13.TabIndex = 25;
			this.label13.Text = "Image rescale factor:";
			// 
			// nudLrnShapeScalingLevel
			// 
			this.nudLrnShapeScalingLevel.Location = new System.Drawing.Point(162, 76);
			this.nudLrnShapeScalingLevel.Maximum = new decimal(new int[] {
            32768,
            0,
            0,
            0});
			this.nudLrnShapeScalingLevel.Name = "nudLrnShapeScalingLevel";
			this.nudLrnShapeScalingLevel.Size = new System.Drawing.Size(78, 20);
			this.nudLrnShapeScalingLevel.TabIndex = 15;
			// 
			// label12
			// 
			this.label12.AutoSize = true;
			this.label12.Location = new System.Drawing.Point(54, 78);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(102, 13);
			this.label12.TabIndex = 23;
			this.label12.Text = "Shape scaling level:";
			// 
			// comboLrnFeatureType
			// 
			this.comboLrnFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboLrnFeatureType.FormattingEnabled = true;
			this.comboLrnFeatureType.Location = new System.Drawing.Point(162, 49);
			this.comboLrnFeatureType.Name = "comboLrnFeatureType";
			this.comboLrnFeatureType.Size = new System.Drawing.Size(78, 21);
			this.comboLrnFeatureType.TabIndex = 14;
			this.comboLrnFeatureType.SelectedIndexChanged += new System.EventHandler(this.ComboLrnFeatureTypeSelectedIndexChanged);
			// 
			// label7
			// 
			this.label7.AutoSize = true;
			this.label7.Location = new System.Drawing.Point(87, 52);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(69, 13);
			this.label7.TabIndex = 21;
			this.label7.Text = "Feature type:";
			// 
			// comboLearningModes
			// 
			this.comboLearningModes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboLearningModes.FormattingEnabled = true;
			this.comboLearningModes.Location = new System.Drawing.Point(162, 22);
			this.comboLearningModes.Name = "comboLearningModes";
			this.comboLearningModes.Size = new System.Drawing.Size(78, 21);
			this.comboLearningModes.TabIndex = 13;
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Location = new System.Drawing.Point(119, 25);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(37, 13);
			this.label6.TabIndex = 19;
			this.label6.Text = "Mode:";
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.chbRecUseColorInfo);
			this.groupBox4.Controls.Add(this.nudRecognitionPeriod);
			this.groupBox4.Controls.Add(this.label18);
			this.groupBox4.Controls.Add(this.nudRecImageRescaleFactor);
			this.groupBox4.Controls.Add(this.label14);
			this.groupBox4.Controls.Add(this.nudRecShapeScalingLevel);
			this.groupBox4.Controls.Add(this.label15);
			this.groupBox4.Controls.Add(this.comboRecFeatureType);
			this.groupBox4.Controls.Add(this.label16);
			this.groupBox4.Location = new System.Drawing.Point(343, 182);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(325, 157);
			this.groupBox4.TabIndex = 7;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "Recognition";
			// 
			// chbRecUseColorInfo
			// 
			this.chbRecUseColorInfo.AutoSize = true;
			this.chbRecUseColorInfo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.chbRecUseColorInfo.Location = new System.Drawing.Point(49, 133);
			this.chbRecUseColorInfo.Name = "chbRecUseColorInfo";
			this.chbRecUseColorInfo.Size = new System.Drawing.Size(125, 17);
			this.chbRecUseColorInfo.TabIndex = 27;
			this.chbRecUseColorInfo.Text = "Use color information";
			this.chbRecUseColorInfo.UseVisualStyleBackColor = true;
			// 
			// nudRecognitionPeriod
			// 
			this.nudRecognitionPeriod.Location = new System.Drawing.Point(162, 109);
			this.nudRecognitionPeriod.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
			this.nudRecognitionPeriod.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
			this.nudRecognitionPeriod.Name = "nudRecognitionPeriod";
			this.nudRecognitionPeriod.Size = new System.Drawing.Size(78, 20);
			this.nudRecognitionPeriod.TabIndex = 20;
			this.nudRecognitionPeriod.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
			// 
			// label18
			// 
			this.label18.AutoSize = true;
			this.label18.Location = new System.Drawing.Point(22, 111);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(139, 13);
			this.label18.TabIndex = 27;
			this.label18.Text = "Tracking recognition period:";
			// 
			// nudRecImageRescaleFactor
			// 
			this.nudRecImageRescaleFactor.DecimalPlaces = 2;
			this.nudRecImageRescaleFactor.Location = new System.Drawing.Point(162, 77);
			this.nudRecImageRescaleFactor.Maximum = new decimal(new int[] {
            5,
            0,
            0,
            0});
			this.nudRecImageRescaleFactor.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            131072});
			this.nudRecImageRescaleFactor.Name = "nudRecImageRescaleFactor";
			this.nudRecImageRescaleFactor.Size = new System.Drawing.Size(78, 20);
			this.nudRecImageRescaleFactor.TabIndex = 19;
			this.nudRecImageRescaleFactor.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// label14
			// 
			this.label14.AutoSize = true;
			this.label14.Location = new System.Drawing.Point(50, 79);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(106, 13);
			this.label14.TabIndex = 25;
			this.label14.Text = "Image rescale factor:";
			// 
			// nudRecShapeScalingLevel
			// 
			this.nudRecShapeScalingLevel.Location = new System.Drawing.Point(162, 51);
			this.nudRecShapeScalingLevel.Maximum = new decimal(new int[] {
            32768,
            0,
            0,
            0});
			this.nudRecShapeScalingLevel.Name = "nudRecShapeScalingLevel";
			this.nudRecShapeScalingLevel.Size = new System.Drawing.Size(78, 20);
			this.nudRecShapeScalingLevel.TabIndex = 18;
			// 
			// label15
			// 
			this.label15.AutoSize = true;
			this.label15.Location = new System.Drawing.Point(54, 53);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(102, 13);
			this.label15.TabIndex = 23;
			this.label15.Text = "Shape scaling level:";
			// 
			// comboRecFeatureType
			// 
			this.comboRecFeatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboRecFeatureType.FormattingEnabled = true;
			this.comboRecFeatureType.Location = new System.Drawing.Point(162, 24);
			this.comboRecFeatureType.Name = "comboRecFeatureType";
			this.comboRecFeatureType.Size = new System.Drawing.Size(78, 21);
			this.comboRecFeatureType.TabIndex = 17;
			this.comboRecFeatureType.SelectedIndexChanged += new System.EventHandler(this.ComboRecFeatureTypeSelectedIndexChanged);
			// 
			// label16
			// 
			this.label16.AutoSize = true;
			this.label16.Location = new System.Drawing.Point(87, 27);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(69, 13);
			this.label16.TabIndex = 21;
			this.label16.Text = "Feature type:";
			// 
			// OptionsForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(683, 370);
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.btnReset);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOk);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.generalGroupBox);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "OptionsForm";
			this.Text = "Options";
			this.Load += new System.EventHandler(this.OptionsFormLoad);
			this.generalGroupBox.ResumeLayout(false);
			this.generalGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudNumberOfThreads)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.matchingThresholdUpDown)).EndInit();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.genThresholdUpDown)).EndInit();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudLrnImageRescaleFactor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nudLrnShapeScalingLevel)).EndInit();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudRecognitionPeriod)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nudRecImageRescaleFactor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nudRecShapeScalingLevel)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.GroupBox generalGroupBox;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox comboRecSpeeds;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.CheckBox cboxMaskEnhancement;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.NumericUpDown matchingThresholdUpDown;
		private System.Windows.Forms.ComboBox comboTransformType;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.CheckBox cboxUseTracking;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.NumericUpDown genThresholdUpDown;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.CheckBox autoGenThresholdBox;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Button btnInactiveShapeColor;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Button btnActiveShapeColor;
		private System.Windows.Forms.ColorDialog colorDialog1;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnReset;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.NumericUpDown nudLrnImageRescaleFactor;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.NumericUpDown nudLrnShapeScalingLevel;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.ComboBox comboLrnFeatureType;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.ComboBox comboLearningModes;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.NumericUpDown nudNumberOfThreads;
		private System.Windows.Forms.Label label17;
		private System.Windows.Forms.NumericUpDown nudRecImageRescaleFactor;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.NumericUpDown nudRecShapeScalingLevel;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.ComboBox comboRecFeatureType;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.NumericUpDown nudRecognitionPeriod;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.CheckBox chbLearnUseColorInfo;
		private System.Windows.Forms.CheckBox chbRecUseColorInfo;

	}
}
