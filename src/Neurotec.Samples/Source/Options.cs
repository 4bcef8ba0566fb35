/*
 * Holds the sample's recognition and display settings as one shared instance, saved to and
 * restored from an XML file with XmlSerializer. Defaults come from the color constants in
 * SetDefault and from a temporary SEEngine whose current learning and recognition values are
 * copied in. Instance builds the defaults on first use, while Load always replaces the shared
 * instance, with a deserialized copy when the file exists. The public properties form the file
 * format; the two Color properties are skipped and are stored through HTML string properties
 * instead.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Drawing;

using Neurotec.SentiSight;

namespace Neurotec.Samples.Source
{
	[XmlRoot]
	public class Options
	{
		/// <summary>
		/// Shared by Instance and Load. Load overwrites it, so references taken earlier keep
		/// pointing at the old object.
		/// </summary>
		private static Options _instance;

		public void SetDefault()
		{
			_autoGenThreshold = true;
			_activeShapeColor = Color.Lime;
			_inactiveShapeColor = Color.Green;
			// Stored in a double field and not read from the engine.
			_maxThreshold = int.MaxValue;

			// A throwaway engine supplies its values and is disposed at the end of the block; the
			// thresholds are converted to decimal.
			using (SEEngine engine = new SEEngine())
			{
				_matchingThreshold = (decimal)engine.Recognition.Threshold;
				_generalizationThreshold = (decimal)engine.Learning.GeneralizationThreshold;
				_transformType = engine.Recognition.TransformType;
				_recSpeed = engine.Recognition.Speed;
				_enhanceMask = engine.Learning.EnhanceMask;
				_useTracking = engine.Recognition.UseTracking;
				_learningMode = engine.Learning.Mode;
				_learningFeatureType = engine.Learning.FeatureType;
				_learningShapeScalingLevel = engine.Learning.ShapeScalingLevel;
				_learningImageRescaleFactor = engine.Learning.ImageRescaleFactor;
				_recognitionFeatureType = engine.Recognition.FeatureType;
				_numberOfThreads = engine.NumberOfThreads;
				_recognitionShapeScalingLevel = engine.Recognition.ShapeScalingLevel;
				_recognitionImageRescaleFactor = engine.Recognition.ImageRescaleFactor;
				_trackingRecognitionPeriod = engine.Recognition.TrackingRecognitionPeriod;
				_learningUseColorInformation = engine.Learning.UseColorInformation;
				_recognitionUseColorInformation = engine.Recognition.UseColorInformation;
			}
		}

		public static Options Instance
		{
			get
			{
				if (_instance == null)
				{
					_instance = new Options();
					_instance.SetDefault();
				}
				return _instance;
			}
		}

		public static Options Load(string optionsFileName)
		{
			// Defaults are built first, with the file name attached, so a missing or unreadable
			// file still yields a full set of values that Save() can write back.
			_instance = new Options();
			_instance.SetDefault();
			_instance._optionsFileName = optionsFileName;
			try
			{
				if (File.Exists(optionsFileName))
				{
					XmlSerializer serializer = new XmlSerializer(typeof(Options));
					TextReader reader = null;
					try
					{
						reader = new StreamReader(optionsFileName);
						// XmlSerializer creates the object with its parameterless constructor,
						// which does not call SetDefault. An element missing from the file
						// therefore leaves its field at zero, false or an empty color instead of
						// the engine value.
						_instance = (Options)serializer.Deserialize(reader);
						// The file name is private and not serialized, so it must be set again on
						// the new object.
						_instance._optionsFileName = optionsFileName;
					}
					finally
					{
						if (reader != null)
							reader.Close();
					}
				}
				return _instance;
			}
			catch
			{
				// Deserialize assigns _instance only after it succeeds, so a malformed file
				// returns the defaults object built above.
				return _instance;
			}
		}

		public bool Save()
		{
			// Uses the name set by Load. On an object obtained only through Instance the name is
			// empty, and the overload throws.
			return Save(_optionsFileName);
		}

		public bool Save(string optionsFileName)
		{
			if (string.IsNullOrEmpty(optionsFileName))
			{
				// Thrown before the try, so unlike write errors it reaches the caller instead of
				// turning into false.
				throw new ArgumentNullException("OptionsFileName");
			}
			try
			{
				// Serializes the runtime type. Write or serialization errors return false, and the
				// writer is closed in every case.
				XmlSerializer serializer = new XmlSerializer(GetType());
				TextWriter writer = null;
				try
				{
					writer = new StreamWriter(optionsFileName);
					serializer.Serialize(writer, this);
				}
				finally
				{
					if (writer != null)
						writer.Close();
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		private string _optionsFileName = String.Empty;

		//-----------------------------------------------------------------
		// private variables
		//-----------------------------------------------------------------

		private Color _activeShapeColor;
		private Color _inactiveShapeColor;
		private decimal _matchingThreshold;
		private bool _autoGenThreshold;
		private decimal _generalizationThreshold;
		private SERecTransformType _transformType;
		private SERecSpeed _recSpeed;
		private bool _enhanceMask;
		private bool _useTracking;
		private SELrnMode _learningMode;
		private SEFeatureType _learningFeatureType;
		private int _learningShapeScalingLevel;
		private double _learningImageRescaleFactor;
		private bool _learningUseColorInformation;
		private double _maxThreshold;
		private SEFeatureType _recognitionFeatureType;
		private int _numberOfThreads;
		private int _recognitionShapeScalingLevel;
		private double _recognitionImageRescaleFactor;
		private int _trackingRecognitionPeriod;
		private bool _recognitionUseColorInformation;

		// additional fields to store html colors, because color in xml serialize in very strange way
		[XmlElement()]
		public string ActiveShapeColorHtml
		{
			// ColorTranslator writes known colors by name, such as Lime, and others as #RRGGBB,
			// dropping alpha; FromHtml reads either form back.
			set { _activeShapeColor = System.Drawing.ColorTranslator.FromHtml(value); }
			get { return System.Drawing.ColorTranslator.ToHtml(_activeShapeColor); }
		}

		[XmlElement()]
		public string InactiveShapeColorHtml
		{
			set { _inactiveShapeColor = System.Drawing.ColorTranslator.FromHtml(value); }
			get { return System.Drawing.ColorTranslator.ToHtml(_inactiveShapeColor); }
		}

		//-----------------------------------------------------------------
		// public properties
		//-----------------------------------------------------------------

		[XmlIgnore]
		public Color ActiveShapeColor
		{
			get { return _activeShapeColor; }
			set { _activeShapeColor = value; }
		}

		/// <summary>
		/// Colors are left out of the XML here and written through the Html properties above.
		/// </summary>
		[XmlIgnore]
		public Color InactiveShapeColor
		{
			get { return _inactiveShapeColor; }
			set { _inactiveShapeColor = value; }
		}

		[XmlElement()]
		public decimal MatchingThreshold
		{
			get { return _matchingThreshold; }
			set { _matchingThreshold = value; }
		}

		[XmlElement()]
		public bool AutoGenThreshold
		{
			get { return _autoGenThreshold; }
			set { _autoGenThreshold = value; }
		}

		/// <summary>
		/// XML element names follow property names, including this spelling. Renaming a property
		/// changes the file format, and files written before the rename lose that value on load.
		/// </summary>
		[XmlElement()]
		public decimal GeneralizationTreshold
		{
			get { return _generalizationThreshold; }
			set { _generalizationThreshold = value; }
		}

		/// <summary>
		/// Enum values are written by member name, so saved files depend on the SentiSight enum
		/// names.
		/// </summary>
		[XmlElement()]
		public SERecTransformType TransformType
		{
			get { return _transformType; }
			set { _transformType = value; }
		}

		[XmlElement()]
		public SERecSpeed RecSpeed
		{
			get { return _recSpeed; }
			set { _recSpeed = value; }
		}

		[XmlElement()]
		public bool EnhanceMask
		{
			get { return _enhanceMask; }
			set { _enhanceMask = value; }
		}

		[XmlElement()]
		public bool UseTracking
		{
			get { return _useTracking; }
			set { _useTracking = value; }
		}

		[XmlElement()]
		public SELrnMode LearningMode
		{
			get { return _learningMode; }
			set { _learningMode = value; }
		}

		[XmlElement()]
		public SEFeatureType LearningFeatureType
		{
			get { return _learningFeatureType; }
			set { _learningFeatureType = value; }
		}

		[XmlElement()]
		public int LearningShapeScalingLevel
		{
			get { return _learningShapeScalingLevel; }
			set { _learningShapeScalingLevel = value; }
		}

		[XmlElement()]
		public double LearningImageRescaleFactor
		{
			get { return _learningImageRescaleFactor; }
			set { _learningImageRescaleFactor = value; }
		}

		[XmlElement()]
		public bool LearningUseColorInformation
		{
			get { return _learningUseColorInformation; }
			set { _learningUseColorInformation = value; }
		}

		/// <summary>
		/// Not taken from the engine; SetDefault sets it to int.MaxValue.
		/// </summary>
		[XmlElement()]
		public double MaxThreshold
		{
			get { return _maxThreshold; }
			set { _maxThreshold = value; }
		}

		[XmlElement()]
		public SEFeatureType RecognitionFeatureType
		{
			get { return _recognitionFeatureType; }
			set { _recognitionFeatureType = value; }
		}

		[XmlElement()]
		public int NumberOfThreads
		{
			get { return _numberOfThreads; }
			set { _numberOfThreads = value; }
		}

		[XmlElement()]
		public int RecognitionShapeScalingLevel
		{
			get { return _recognitionShapeScalingLevel; }
			set { _recognitionShapeScalingLevel = value; }
		}

		[XmlElement()]
		public double RecognitionImageRescaleFactor
		{
			get { return _recognitionImageRescaleFactor; }
			set { _recognitionImageRescaleFactor = value; }
		}

		[XmlElement()]
		public int TrackingRecognitionPeriod
		{
			get { return _trackingRecognitionPeriod; }
			set { _trackingRecognitionPeriod = value; }
		}

		[XmlElement()]
		public bool RecognitionUseColorInformation
		{
			get { return _recognitionUseColorInformation; }
			set { _recognitionUseColorInformation = value; }
		}
	}
}
