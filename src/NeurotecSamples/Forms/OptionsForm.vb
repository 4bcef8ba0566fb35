' Lets the user view and edit display colors and SentiSight learning and recognition settings kept
' in the shared Options.Instance, and applies them to the SEEngine passed to the constructor.
' Shared tables pair display labels with engine enum values, and the constructor fills the combo
' boxes from them in table order, so a combo's SelectedIndex indexes straight into its table. On
' load, LoadValues copies Options into the controls. OK copies the controls back into Options,
' applies them to the engine through SetValues, saves and closes the form. Reset restores
' defaults, applies and saves them, then reloads the controls.
Imports Neurotec.Samples.Source
Imports Neurotec.SentiSight

Namespace Forms
Partial Public Class OptionsForm
	Inherits Form

	#Region "SentiSight constants"

	''' <summary>
	''' One table feeds both the learning and the recognition feature-type combos, so its order must
	''' stay the same as their item order.
	''' </summary>
	Private Shared ReadOnly SeFeatureTypes As KeyValuePair(Of String, SEFeatureType)() = New KeyValuePair(Of String, SEFeatureType)() {New KeyValuePair(Of String, SEFeatureType)("Blob", SEFeatureType.Blob), New KeyValuePair(Of String, SEFeatureType)("Shape", SEFeatureType.Shape), New KeyValuePair(Of String, SEFeatureType)("Combined", SEFeatureType.Combined)}

	''' <summary>
	''' Each key is both the text shown in its combo and the item LoadValues selects, so keys must
	''' be unique within a table.
	''' </summary>
	Private Shared ReadOnly SeRecTransformTypes As KeyValuePair(Of String, SERecTransformType)() = New KeyValuePair(Of String, SERecTransformType)() {New KeyValuePair(Of String, SERecTransformType)("Auto", SERecTransformType.Auto), New KeyValuePair(Of String, SERecTransformType)("Pespective", SERecTransformType.Pespective), New KeyValuePair(Of String, SERecTransformType)("Affine", SERecTransformType.Affine), New KeyValuePair(Of String, SERecTransformType)("Similarity", SERecTransformType.Similarity)}
	Private Shared ReadOnly SeRecSpeeds As KeyValuePair(Of String, SERecSpeed)() = New KeyValuePair(Of String, SERecSpeed)() {New KeyValuePair(Of String, SERecSpeed)("Low", SERecSpeed.Low), New KeyValuePair(Of String, SERecSpeed)("High", SERecSpeed.High)}
	Private Shared ReadOnly SeLearnModes As KeyValuePair(Of String, SELrnMode)() = New KeyValuePair(Of String, SELrnMode)() {New KeyValuePair(Of String, SELrnMode)("LowProfile", SELrnMode.LowProfile), New KeyValuePair(Of String, SELrnMode)("HighProfile", SELrnMode.HighProfile), New KeyValuePair(Of String, SELrnMode)("HighProfileEx", SELrnMode.HighProfileEx)}

	#End Region

	''' <summary>
	''' Kept only so SetValues can push settings into the engine; this form never creates or
	''' releases it.
	''' </summary>
	Private ReadOnly _engine As SEEngine

	Public Sub New(ByVal engine As SEEngine)
		InitializeComponent()

		_engine = engine

		' BeginUpdate and EndUpdate stop the combo from redrawing after every added item.
		comboTransformType.BeginUpdate()
		For Each sType As KeyValuePair(Of String, SERecTransformType) In SeRecTransformTypes
			comboTransformType.Items.Add(sType.Key)
		Next sType
		comboTransformType.EndUpdate()

		comboRecSpeeds.BeginUpdate()
		For Each rSpeed As KeyValuePair(Of String, SERecSpeed) In SeRecSpeeds
			comboRecSpeeds.Items.Add(rSpeed.Key)
		Next rSpeed
		comboRecSpeeds.EndUpdate()

		comboLearningModes.BeginUpdate()
		For Each lMode As KeyValuePair(Of String, SELrnMode) In SeLearnModes
			comboLearningModes.Items.Add(lMode.Key)
		Next lMode
		comboLearningModes.EndUpdate()

		comboLrnFeatureType.BeginUpdate()
		For Each sType As KeyValuePair(Of String, SEFeatureType) In SeFeatureTypes
			comboLrnFeatureType.Items.Add(sType.Key)
		Next sType
		comboLrnFeatureType.EndUpdate()

		comboRecFeatureType.BeginUpdate()
		For Each sType As KeyValuePair(Of String, SEFeatureType) In SeFeatureTypes
			comboRecFeatureType.Items.Add(sType.Key)
		Next sType
		comboRecFeatureType.EndUpdate()
	End Sub

	''' <summary>
	''' Cancel leaves both the button and Options untouched. Otherwise the color goes into
	''' Options.Instance at once, before OK, but it is only written out when Save runs.
	''' </summary>
	Private Sub BtnActiveShapeColorClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnActiveShapeColor.Click
		Dim result As DialogResult = colorDialog1.ShowDialog()
		If result = DialogResult.Cancel Then
			Return
		End If
		btnActiveShapeColor.BackColor = colorDialog1.Color
		Options.Instance.ActiveShapeColor = colorDialog1.Color
	End Sub

	Private Sub BtnInactiveShapeColorClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnInactiveShapeColor.Click
		Dim result As DialogResult = colorDialog1.ShowDialog()
		If result = DialogResult.Cancel Then
			Return
		End If
		btnInactiveShapeColor.BackColor = colorDialog1.Color
		Options.Instance.InactiveShapeColor = colorDialog1.Color
	End Sub

	Private Sub BtnOkClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
		' The button BackColor holds the chosen color, since the color handlers set it.
		Options.Instance.ActiveShapeColor = btnActiveShapeColor.BackColor
		Options.Instance.InactiveShapeColor = btnInactiveShapeColor.BackColor

		Options.Instance.MatchingThreshold = matchingThresholdUpDown.Value
		Options.Instance.AutoGenThreshold = autoGenThresholdBox.Checked
		Options.Instance.GeneralizationThreshold = genThresholdUpDown.Value
		' Each lookup needs the combo to have a selection, because an index of -1 would fall
		' outside the table.
		Options.Instance.TransformType = SeRecTransformTypes(comboTransformType.SelectedIndex).Value
		Options.Instance.RecSpeed = SeRecSpeeds(comboRecSpeeds.SelectedIndex).Value
		Options.Instance.EnhanceMask = cboxMaskEnhancement.Checked
		Options.Instance.UseTracking = cboxUseTracking.Checked
		Options.Instance.LearningMode = SeLearnModes(comboLearningModes.SelectedIndex).Value
		Options.Instance.LearningFeatureType = SeFeatureTypes(comboLrnFeatureType.SelectedIndex).Value
		' Convert.ToInt32 on a Decimal rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
		Options.Instance.LearningShapeScalingLevel = Convert.ToInt32(nudLrnShapeScalingLevel.Value)
		Options.Instance.LearningImageRescaleFactor = Convert.ToDouble(nudLrnImageRescaleFactor.Value)
		Options.Instance.LearningUseColorInformation = chbLrnUseColorInfo.Checked

		Options.Instance.RecognitionFeatureType = SeFeatureTypes(comboRecFeatureType.SelectedIndex).Value
		Options.Instance.RecognitionShapeScalingLevel = Convert.ToInt32(nudRecShapeScalingLevel.Value)
		Options.Instance.RecognitionImageRescaleFactor = Convert.ToDouble(nudRecImageRescaleFactor.Value)
		Options.Instance.TrackingRecognitionPeriod = Convert.ToInt32(nudRecPeriod.Value)
		Options.Instance.RecognitionUseColorInformation = chbRecUseColorInfo.Checked

		Options.Instance.NumberOfThreads = Convert.ToInt32(nudNumberOfThreads.Value)

		' SetValues reads from Options, not from the controls, so it must run after the
		' assignments above. The engine then receives exactly what is saved.
		SetValues()

		Options.Instance.Save()

		' Setting DialogResult on a modal form closes it and returns OK to the caller.
		DialogResult = DialogResult.OK
	End Sub

	Private Sub BtnResetClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
		' Order matters: defaults first, then the engine gets them, then they are saved, and only
		' then are the controls refreshed to show them.
		Options.Instance.SetDefault()

		SetValues()

		Options.Instance.Save()

		LoadValues()
	End Sub

	Private Sub ComboLrnFeatureTypeSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboLrnFeatureType.SelectedIndexChanged
		' The scaling level applies only to the Shape feature type. Choosing Blob or Combined
		' disables the up-down.
		nudLrnShapeScalingLevel.Enabled = SeFeatureTypes(comboLrnFeatureType.SelectedIndex).Value = SEFeatureType.Shape
	End Sub

	Private Sub ComboRecFeatureTypeSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboRecFeatureType.SelectedIndexChanged
		nudRecShapeScalingLevel.Enabled = SeFeatureTypes(comboRecFeatureType.SelectedIndex).Value = SEFeatureType.Shape
	End Sub

	Private Sub ComboRecSpeedsSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboRecSpeeds.SelectedIndexChanged
		' The period field is enabled when no speed is selected or the speed is not High. For
		' example, Low enables it and High disables it.
		nudRecPeriod.Enabled = comboRecSpeeds.SelectedIndex = -1 Or (SeRecSpeeds(comboRecSpeeds.SelectedIndex).Value <> SERecSpeed.High)
	End Sub

	Private Sub OptionsFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		LoadValues()
		' Centering happens after LoadValues, once the controls hold their values.
		CenterToParent()
	End Sub

	''' <summary>
	''' Copies Options.Instance into the controls. The enable state of dependent fields follows from
	''' the SelectedIndexChanged handlers that fire when the combos are selected below.
	''' </summary>
	Private Sub LoadValues()
		btnActiveShapeColor.BackColor = Options.Instance.ActiveShapeColor
		btnInactiveShapeColor.BackColor = Options.Instance.InactiveShapeColor

		' Maximum is raised before Value because NumericUpDown throws ArgumentOutOfRangeException
		' for a Value outside Minimum..Maximum.
		matchingThresholdUpDown.Maximum = Options.Instance.MaxThreshold
		matchingThresholdUpDown.Value = Options.Instance.MatchingThreshold
		genThresholdUpDown.Maximum = Options.Instance.MaxThreshold
		genThresholdUpDown.Value = Options.Instance.GeneralizationThreshold
		cboxMaskEnhancement.Checked = Options.Instance.EnhanceMask
		cboxUseTracking.Checked = Options.Instance.UseTracking
		autoGenThresholdBox.Checked = Options.Instance.AutoGenThreshold
		chbRecUseColorInfo.Checked = Options.Instance.RecognitionUseColorInformation
		chbLrnUseColorInfo.Checked = Options.Instance.LearningUseColorInformation

		nudLrnShapeScalingLevel.Value = Options.Instance.LearningShapeScalingLevel
		nudRecShapeScalingLevel.Value = Options.Instance.RecognitionShapeScalingLevel
		nudLrnImageRescaleFactor.Value = Convert.ToDecimal(Options.Instance.LearningImageRescaleFactor)
		nudRecImageRescaleFactor.Value = Convert.ToDecimal(Options.Instance.RecognitionImageRescaleFactor)
		nudRecPeriod.Value = Convert.ToDecimal(Options.Instance.TrackingRecognitionPeriod)

		nudNumberOfThreads.Value = Options.Instance.NumberOfThreads
		' Caps the thread count at the logical processor count, for example 8 on an eight-thread
		' machine.
		nudNumberOfThreads.Maximum = Environment.ProcessorCount

		' Linear search for the label whose enum value matches the stored setting. If no entry
		' matches, the combo's selection is left as it was.
		For Each sType As KeyValuePair(Of String, SERecTransformType) In SeRecTransformTypes
			If sType.Value = Options.Instance.TransformType Then
				comboTransformType.SelectedItem = sType.Key
				Exit For
			End If
		Next sType

		' Selecting the speed raises ComboRecSpeedsSelectedIndexChanged, which updates whether the
		' tracking period can be edited.
		For Each rSpeed As KeyValuePair(Of String, SERecSpeed) In SeRecSpeeds
			If rSpeed.Value = Options.Instance.RecSpeed Then
				comboRecSpeeds.SelectedItem = rSpeed.Key
				Exit For
			End If
		Next rSpeed

		For Each lMode As KeyValuePair(Of String, SELrnMode) In SeLearnModes
			If lMode.Value = Options.Instance.LearningMode Then
				comboLearningModes.SelectedItem = lMode.Key
				Exit For
			End If
		Next lMode

		' This table is searched twice, once for the learning feature type and once for the
		' recognition feature type. Each selection fires its handler to enable or disable the
		' matching scaling level.
		For Each sType As KeyValuePair(Of String, SEFeatureType) In SeFeatureTypes
			If sType.Value = Options.Instance.LearningFeatureType Then
				comboLrnFeatureType.SelectedItem = sType.Key
				Exit For
			End If
		Next sType

		For Each sType As KeyValuePair(Of String, SEFeatureType) In SeFeatureTypes
			If sType.Value = Options.Instance.RecognitionFeatureType Then
				comboRecFeatureType.SelectedItem = sType.Key
				Exit For
			End If
		Next sType
	End Sub

	''' <summary>
	''' Copies Options.Instance into the engine's Recognition and Learning settings. The two
	''' thresholds are stored as Decimal and converted to Double for the engine.
	''' </summary>
	Private Sub SetValues()
		_engine.Recognition.Threshold = Convert.ToDouble(Options.Instance.MatchingThreshold)
		_engine.Recognition.TransformType = Options.Instance.TransformType
		_engine.Recognition.Speed = Options.Instance.RecSpeed
		_engine.Learning.EnhanceMask = Options.Instance.EnhanceMask
		_engine.Learning.GeneralizationThreshold = Convert.ToDouble(Options.Instance.GeneralizationThreshold)
		_engine.Learning.Mode = Options.Instance.LearningMode
		_engine.Learning.FeatureType = Options.Instance.LearningFeatureType
		_engine.Learning.ShapeScalingLevel = Options.Instance.LearningShapeScalingLevel
		_engine.Learning.ImageRescaleFactor = Options.Instance.LearningImageRescaleFactor
		_engine.Learning.UseColorInformation = Options.Instance.LearningUseColorInformation

		' The recognition settings mirror the learning group, with their own feature type, scaling
		' level, rescale factor and color flag, plus the tracking options.
		_engine.Recognition.UseTracking = Options.Instance.UseTracking
		_engine.Recognition.FeatureType = Options.Instance.RecognitionFeatureType
		_engine.Recognition.ShapeScalingLevel = Options.Instance.RecognitionShapeScalingLevel
		_engine.Recognition.ImageRescaleFactor = Options.Instance.RecognitionImageRescaleFactor
		_engine.Recognition.TrackingRecognitionPeriod = Options.Instance.TrackingRecognitionPeriod
		_engine.Recognition.UseColorInformation = Options.Instance.RecognitionUseColorInformation

		' The thread count is applied to the engine as a whole, not to the learning or recognition
		' settings.
		_engine.NumberOfThreads = Options.Instance.NumberOfThreads
	End Sub
End Class
End Namespace
