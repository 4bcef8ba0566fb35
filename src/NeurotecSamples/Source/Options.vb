' Keeps the application's settings in one shared Options object, which XmlSerializer reads from
' and writes to an XML file. The defaults are two fixed shape colors, a maximum threshold of
' Int32.MaxValue, automatic threshold generation, and every recognition and learning setting
' copied from a freshly created SEEngine. Load first replaces the shared object with defaults,
' then with the deserialized copy when the file exists and parses. It also records the path, so
' the parameterless Save writes back to it. The shape colors are stored as strings, converted
' through ColorTranslator.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Neurotec.SentiSight

Namespace Source

	<XmlRoot> _
	Public Class Options

		''' <summary>
		''' Builds and disposes a whole SEEngine only to copy its current recognition and learning
		''' settings, so these defaults follow whatever the engine reports; the colors, maximum
		''' threshold and auto-threshold flag are set directly.
		''' </summary>
		Public Sub SetDefault()
			_autoGenThreshold = True
			_activeShapeColor = Color.Lime
			_inactiveShapeColor = Color.Green
			' Int32.MaxValue widens exactly into the Double field as 2147483647.
			_maxThreshold = Int32.MaxValue
			Using engine As SEEngine = New SEEngine
				_matchingThreshold = CDec(engine.Recognition.Threshold)
				_generalizationThreshold = CDec(engine.Learning.GeneralizationThreshold)
				_transformType = engine.Recognition.TransformType
				_recSpeed = engine.Recognition.Speed
				_enhanceMask = engine.Learning.EnhanceMask
				_useTracking = engine.Recognition.UseTracking
				_learningMode = engine.Learning.Mode
				_learningFeatureType = engine.Learning.FeatureType
				_learningShapeScalingLevel = engine.Learning.ShapeScalingLevel
				_learningImageRescaleFactor = engine.Learning.ImageRescaleFactor
				_recognitionFeatureType = engine.Recognition.FeatureType
				_numberOfThreads = engine.NumberOfThreads
				_recognitionShapeScalingLevel = engine.Recognition.ShapeScalingLevel
				_recognitionImageRescaleFactor = engine.Recognition.ImageRescaleFactor
				_trackingRecognitionPeriod = engine.Recognition.TrackingRecognitionPeriod
				_recognitionUseColorInformation = engine.Recognition.UseColorInformation
				_learningUseColorInformation = engine.Learning.UseColorInformation
			End Using
		End Sub
		Shared _instance As Options
		''' <summary>
		''' Created lazily with SetDefault values on first read. After Load, it returns the object
		''' Load stored. References taken earlier keep their old values, because Load assigns a new
		''' object instead of updating the existing one.
		''' </summary>
		Public Shared ReadOnly Property Instance() As Options
			Get
				If _instance Is Nothing Then
					_instance = New Options
					_instance.SetDefault()
				End If
				Return _instance
			End Get
		End Property

		Public Shared Function Load(optionsFileName As String) As Options
			' Defaults are installed first, so a missing file, or any exception swallowed by the
			' empty Catch, still leaves the caller a complete default object that carries the
			' given file name.
			_instance = New Options
			_instance.SetDefault()
			_instance._optionsFileName = optionsFileName
			Try
				If File.Exists(optionsFileName) Then
					Dim serializer As XmlSerializer = New XmlSerializer(GetType(Options))
					Dim reader As TextReader = Nothing
					Try
						reader = New StreamReader(optionsFileName)
						Dim settings As XmlReaderSettings = New XmlReaderSettings
						' DTDs are refused and no XmlResolver is set, so parsing cannot pull in a
						' DTD or any external resource.
						settings.DtdProcessing = DtdProcessing.Prohibit
						settings.XmlResolver = Nothing
						Using xmlReader As XmlReader = XmlReader.Create(reader, settings)
							' XmlSerializer builds the object through the plain constructor, which
							' does not call SetDefault. Any element absent from the file therefore
							' keeps its type default (0, False, Color.Empty) instead of the engine
							' value. If deserialization throws, the defaults object assigned above
							' remains.
							_instance = CType(serializer.Deserialize(xmlReader), Options)
						End Using
						' The file name field is private and so is not serialized; it must be
						' restored here, or the parameterless Save would throw on the empty path.
						_instance._optionsFileName = optionsFileName
					Finally
						If reader IsNot Nothing Then
							reader.Close()
						End If
					End Try
				End If
			Catch
			End Try
			Return _instance
		End Function

		Private _optionsFileName As String = String.Empty
		''' <summary>
		''' Writes to the path recorded by Load; an object obtained only through Instance has an
		''' empty path, so this throws ArgumentNullException.
		''' </summary>
		Public Function Save() As Boolean
			Return Save(_optionsFileName)
		End Function

		Public Function Save(optionsFileName As String) As Boolean
			' An empty name throws before the Try and so propagates to the caller; I/O and
			' serialization failures inside the Try are reported only as a False result.
			If String.IsNullOrEmpty(optionsFileName) Then
				Throw New ArgumentNullException("OptionsFileName")
			End If
			Try
				' Me.GetType() serializes the runtime type, which matches the GetType(Options)
				' that Load uses only when the object is a plain Options.
				Dim serializer As XmlSerializer = New XmlSerializer(Me.GetType())
				Dim writer As TextWriter = Nothing
				Try
					writer = New StreamWriter(optionsFileName)
					serializer.Serialize(writer, Me)
				Finally
					If writer IsNot Nothing Then
						writer.Close()
					End If
				End Try
				Return True
			Catch
				Return False
			End Try
		End Function


		Private _activeShapeColor As Color
		Public Property ActiveShapeColor() As Color
			Get
				Return _activeShapeColor
			End Get
			Set(value As Color)
				_activeShapeColor = value
			End Set
		End Property

		''' <summary>
		''' XML form of ActiveShapeColor: ToHtml writes the shared field as a string and FromHtml
		''' parses it back into that same field, so the two properties always agree.
		''' </summary>
		<XmlElement>
		Public Property ActiveShapeColorHtml() As String
			Get
				Return ColorTranslator.ToHtml(_activeShapeColor)
			End Get
			Set(value As String)
				' If FromHtml rejects a string read from the file, the exception aborts
				' deserialization and Load falls back to its defaults object.
				_activeShapeColor = ColorTranslator.FromHtml(value)
			End Set
		End Property

		Private _inactiveShapeColor As Color
		Public Property InactiveShapeColor() As Color
			Get
				Return _inactiveShapeColor
			End Get
			Set(value As Color)
				_inactiveShapeColor = value
			End Set
		End Property

		''' <summary>
		''' Same string round-trip as ActiveShapeColorHtml, backed by the inactive color field.
		''' </summary>
		<XmlElement>
		Public Property InactiveShapeColorHtml() As String
			Get
				Return ColorTranslator.ToHtml(_inactiveShapeColor)
			End Get
			Set(value As String)
				_inactiveShapeColor = ColorTranslator.FromHtml(value)
			End Set
		End Property

		Private _matchingThreshold As Decimal
		<XmlElement>
		Public Property MatchingThreshold() As Decimal
			Get
				Return _matchingThreshold
			End Get
			Set(value As Decimal)
				_matchingThreshold = value
			End Set
		End Property

		Private _autoGenThreshold As Boolean
		<XmlElement>
		Public Property AutoGenThreshold() As Boolean
			Get
				Return _autoGenThreshold
			End Get
			Set(value As Boolean)
				_autoGenThreshold = value
			End Set
		End Property

		Private _generalizationThreshold As Decimal
		<XmlElement>
		Public Property GeneralizationThreshold() As Decimal
			Get
				Return _generalizationThreshold
			End Get
			Set(value As Decimal)
				_generalizationThreshold = value
			End Set
		End Property

		Private _transformType As SERecTransformType
		<XmlElement>
		Public Property TransformType() As SERecTransformType
			Get
				Return _transformType
			End Get
			Set(value As SERecTransformType)
				_transformType = value
			End Set
		End Property

		Private _recSpeed As SERecSpeed
		<XmlElement>
		Public Property RecSpeed() As SERecSpeed
			Get
				Return _recSpeed
			End Get
			Set(value As SERecSpeed)
				_recSpeed = value
			End Set
		End Property

		Private _enhanceMask As Boolean
		<XmlElement>
		Public Property EnhanceMask() As Boolean
			Get
				Return _enhanceMask
			End Get
			Set(value As Boolean)
				_enhanceMask = value
			End Set
		End Property

		Private _useTracking As Boolean
		<XmlElement>
		Public Property UseTracking() As Boolean
			Get
				Return _useTracking
			End Get
			Set(value As Boolean)
				_useTracking = value
			End Set
		End Property

		Private _learningMode As SELrnMode
		<XmlElement>
		Public Property LearningMode() As SELrnMode
			Get
				Return _learningMode
			End Get
			Set(value As SELrnMode)
				_learningMode = value
			End Set
		End Property

		Private _learningFeatureType As SEFeatureType
		<XmlElement>
		Public Property LearningFeatureType() As SEFeatureType
			Get
				Return _learningFeatureType
			End Get
			Set(value As SEFeatureType)
				_learningFeatureType = value
			End Set
		End Property

		Private _learningShapeScalingLevel As Integer
		<XmlElement>
		Public Property LearningShapeScalingLevel() As Integer
			Get
				Return _learningShapeScalingLevel
			End Get
			Set(value As Integer)
				_learningShapeScalingLevel = value
			End Set
		End Property

		Private _learningImageRescaleFactor As Double
		<XmlElement>
		Public Property LearningImageRescaleFactor() As Double
			Get
				Return _learningImageRescaleFactor
			End Get
			Set(value As Double)
				_learningImageRescaleFactor = value
			End Set
		End Property

		Private _learningUseColorInformation As Boolean
		<XmlElement>
		Public Property LearningUseColorInformation() As Boolean
			Get
				Return _learningUseColorInformation
			End Get
			Set(value As Boolean)
				_learningUseColorInformation = value
			End Set
		End Property

		Private _maxThreshold As Double
		<XmlElement>
		Public Property MaxThreshold() As Double
			Get
				Return _maxThreshold
			End Get
			Set(value As Double)
				_maxThreshold = value
			End Set
		End Property

		Private _recognitionFeatureType As SEFeatureType
		<XmlElement>
		Public Property RecognitionFeatureType() As SEFeatureType
			Get
				Return _recognitionFeatureType
			End Get
			Set(value As SEFeatureType)
				_recognitionFeatureType = value
			End Set
		End Property

		Private _numberOfThreads As Integer
		<XmlElement>
		Public Property NumberOfThreads() As Integer
			Get
				Return _numberOfThreads
			End Get
			Set(value As Integer)
				_numberOfThreads = value
			End Set
		End Property

		Private _recognitionShapeScalingLevel As Integer
		<XmlElement>
		Public Property RecognitionShapeScalingLevel() As Integer
			Get
				Return _recognitionShapeScalingLevel
			End Get
			Set(value As Integer)
				_recognitionShapeScalingLevel = value
			End Set
		End Property

		Private _recognitionImageRescaleFactor As Double
		<XmlElement>
		Public Property RecognitionImageRescaleFactor() As Double
			Get
				Return _recognitionImageRescaleFactor
			End Get
			Set(value As Double)
				_recognitionImageRescaleFactor = value
			End Set
		End Property

		Private _trackingRecognitionPeriod As Integer
		<XmlElement>
		Public Property TrackingRecognitionPeriod() As Integer
			Get
				Return _trackingRecognitionPeriod
			End Get
			Set(value As Integer)
				_trackingRecognitionPeriod = value
			End Set
		End Property

		Private _recognitionUseColorInformation As Boolean
		<XmlElement()>
		Public Property RecognitionUseColorInformation() As Boolean
			Get
				Return _recognitionUseColorInformation
			End Get
			Set(value As Boolean)
				_recognitionUseColorInformation = value
			End Set
		End Property

	End Class

End Namespace
