' Lets the user view and edit a shared options object: the property setter copies every setting
' into the dialog's controls, and the save handler copies the control states back into that same
' object before closing with an OK result. Small event handlers enable the shape-scaling and
' period inputs according to the feature type and low-speed selections.
Imports Neurotec.SentiSight

Public Partial Class OptionsForm
	Inherits Form
	''' <summary>
	''' InitializeComponent must run before the Options assignment, because the setter writes
	''' straight into the controls it creates.
	''' </summary>
	Public Sub New(options As Options)
		InitializeComponent()

		Me.Options = options
	End Sub

	Private _options As Options
	Public Property Options() As Options
		Get
			Return _options
		End Get
		Set
			' The form keeps the caller's object, so edits made on save are visible to the caller
			' without copying.
			_options = value

			chUseTracking.Checked = _options.UseTracking
			chUseAdaptiveSeparation.Checked = _options.UseAdaptiveSeparation
			chUseEnhancedMask.Checked = _options.UseEnhancedMask
			chLowSpeed.Checked = _options.LowSpeedMode

			rbTime.Checked = _options.UseTimerCountdown
			rbFrameCount.Checked = Not _options.UseTimerCountdown
			numSecondsLearnHolder.Value = CDec(_options.SecondsToLearnHolder)
			numSecondsLearnModel.Value = CDec(_options.SecondsToLearnModel)
			numFramesLearnHolder.Value = CDec(_options.FramesToLearnHolder)
			numFramesLearnModel.Value = CDec(_options.FramesToLearnModel)

			numSecondsLearnHolder.Value = CDec(_options.SecondsToLearnHolder)

			' Fix truncates toward zero before conversion, so a threshold of 42.7 puts the slider
			' at 42 while the label below still shows "42.7".
			trackBarThreshold.Value = CInt(Fix(_options.SimilarityThreshold))
			labelThresholdValue.Text = _options.SimilarityThreshold.ToString()

			Dim featureType As [Enum]
			' The combo items are the boxed SEFeatureType values, so the SelectedItem assignments
			' below can match option values directly.
			For Each featureType In [Enum].GetValues(GetType(SEFeatureType))
				comboLrnFeatureType.Items.Add(featureType)
				comboRecFeatureType.Items.Add(featureType)
			Next

			' Setting SelectedItem raises SelectedIndexChanged, which enables or disables the
			' matching shape-scaling input.
			comboLrnFeatureType.SelectedItem = _options.LearningFeatureType
			comboRecFeatureType.SelectedItem = _options.RecognitionFeatureType

			nudLrnShapeScalingLevel.Value = _options.LearningShapeScalingLevel
			nudRecShapeScalingLevel.Value = _options.RecognitionShapeScalingLevel
			nudLrnImageRescaleFactor.Value = Convert.ToDecimal(_options.LearningImageRescaleFactor)
			nudRecImageRescaleFactor.Value = Convert.ToDecimal(_options.RecognitionImageRescaleFactor)
			nudNumberOfThreads.Value = _options.ThreadCount
			' The thread-count upper bound is tied to the machine's logical processor count.
			nudNumberOfThreads.Maximum = Environment.ProcessorCount

			chbLrnUseColorInfo.Checked = _options.LearningUseColorInformation
			chbRecUseColorInfo.Checked = _options.RecognitationUseColorInformation
			nudPeriod.Value = _options.TrackingRecognitionPeriod
		End Set
	End Property

	Private Sub btnSaveOptions_Click(sender As Object, e As EventArgs) Handles btnSaveOptions.Click
		_options.UseTracking = chUseTracking.Checked
		_options.UseAdaptiveSeparation = chUseAdaptiveSeparation.Checked
		_options.UseEnhancedMask = chUseEnhancedMask.Checked
		_options.LowSpeedMode = chLowSpeed.Checked

		_options.UseTimerCountdown = rbTime.Checked
		' Fix drops the fraction first, so 3.9 seconds is stored as 3.
		_options.SecondsToLearnHolder = Convert.ToInt32(Fix(numSecondsLearnHolder.Value))
		_options.SecondsToLearnModel = Convert.ToInt32(Fix(numSecondsLearnModel.Value))

		_options.FramesToLearnHolder = Convert.ToInt32(Fix(numFramesLearnHolder.Value))
		_options.FramesToLearnModel = Convert.ToInt32(Fix(numFramesLearnModel.Value))

		_options.LearningFeatureType = CType(comboLrnFeatureType.SelectedItem, SEFeatureType)
		_options.LearningShapeScalingLevel = Convert.ToInt32(nudLrnShapeScalingLevel.Value)
		_options.LearningImageRescaleFactor = Convert.ToDouble(nudLrnImageRescaleFactor.Value)
		_options.LearningUseColorInformation = chbLrnUseColorInfo.Checked

		_options.RecognitionFeatureType = CType(comboRecFeatureType.SelectedItem, SEFeatureType)
		_options.RecognitionShapeScalingLevel = Convert.ToInt32(nudRecShapeScalingLevel.Value)
		_options.RecognitionImageRescaleFactor = Convert.ToDouble(nudRecImageRescaleFactor.Value)
		_options.RecognitationUseColorInformation = chbRecUseColorInfo.Checked

		_options.ThreadCount = Convert.ToInt32(nudNumberOfThreads.Value)

		_options.TrackingRecognitionPeriod = Convert.ToInt32(nudPeriod.Value)

		' The slider value is an integer, so a fractional threshold loaded earlier is saved as its
		' truncated whole number.
		_options.SimilarityThreshold = trackBarThreshold.Value

		' Setting DialogResult to OK lets a ShowDialog caller tell a save from a plain close.
		DialogResult = DialogResult.OK
		Close()
	End Sub

	Private Sub trackBarThreshold_Scroll(sender As Object, e As EventArgs) Handles trackBarThreshold.Scroll
		labelThresholdValue.Text = trackBarThreshold.Value.ToString()
	End Sub

	Private Sub comboLrnFeatureType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboLrnFeatureType.SelectedIndexChanged
		' The boxed enum item is converted to an integer and compared with Shape, so scaling is
		' editable only for that feature type.
		nudLrnShapeScalingLevel.Enabled = (CInt(comboLrnFeatureType.SelectedItem) = SEFeatureType.Shape)
	End Sub

	Private Sub comboRecFeatureType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboRecFeatureType.SelectedIndexChanged
		nudRecShapeScalingLevel.Enabled = (CInt(comboRecFeatureType.SelectedItem) = SEFeatureType.Shape)
	End Sub

	Private Sub chLowSpeed_CheckedChanged(sender As Object, e As EventArgs) Handles chLowSpeed.CheckedChanged
		' The period input is editable only in low-speed mode.
		nudPeriod.Enabled = chLowSpeed.Checked
	End Sub
End Class
