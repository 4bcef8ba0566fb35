/*
 * Shows and edits the sample's engine settings, keeping the controls, the shared Options.Instance
 * and the SEEngine in step. The constructor fills the comboboxes from the static name/value lists,
 * so an item's index equals its list position. On Load, LoadValues copies Options.Instance into
 * the controls. OK copies the controls back into Options.Instance, pushes them to the engine
 * through SetValues, then saves. Reset restores defaults, pushes and saves them, then reloads the
 * controls. The color buttons write their color into Options.Instance as soon as a color is
 * picked, without waiting for OK.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Neurotec.Samples.Source;
using Neurotec.SentiSight;

namespace Neurotec.Samples.Forms
{
	public partial class OptionsForm : Form
	{
		#region private static readonly List<KeyValuePair<string, SEFeatureType>>  SeFeatureTypes

		/// <summary>
		/// Shared by both feature-type comboboxes, so one index maps to the same enum value in
		/// either. Both SelectedIndexChanged handlers compare the looked-up value with Shape.
		/// </summary>
		private static readonly List<KeyValuePair<string, SEFeatureType>> SeFeatureTypes = new List<KeyValuePair<string, SEFeatureType>>
		{
			new KeyValuePair<string, SEFeatureType>("Blob", SEFeatureType.Blob),
			new KeyValuePair<string, SEFeatureType>("Shape", SEFeatureType.Shape),
			new KeyValuePair<string, SEFeatureType>("Combined", SEFeatureType.Combined),
		};
		#endregion

		#region private static readonly List<KeyValuePair<string, SERecTransformType>>  SeRecTransformTypes

		/// <summary>
		/// LoadValues selects items by matching this key text, and BtnOkClick reads the value by
		/// index, so each key must match the text added to the combobox.
		/// </summary>
		private static readonly List<KeyValuePair<string, SERecTransformType>> SeRecTransformTypes = new List<KeyValuePair<string, SERecTransformType>>
		{
			new KeyValuePair<string, SERecTransformType>("Auto", SERecTransformType.Auto),
			new KeyValuePair<string, SERecTransformType>("Pespective", SERecTransformType.Pespective),
			new KeyValuePair<string, SERecTransformType>("Affine", SERecTransformType.Affine),
			new KeyValuePair<string, SERecTransformType>("Similarity", SERecTransformType.Similarity),
		};
		#endregion

		#region private static readonly List<KeyValuePair<string, SERecSpeed>>  SeRecSpeeds

		/// <summary>
		/// Holds two entries; choosing High disables the tracking recognition period control in
		/// ComboRecSpeedsSelectedIndexChanged.
		/// </summary>
		private static readonly List<KeyValuePair<string, SERecSpeed>> SeRecSpeeds = new List<KeyValuePair<string, SERecSpeed>>
		{
			new KeyValuePair<string, SERecSpeed>("Low", SERecSpeed.Low),
			new KeyValuePair<string, SERecSpeed>("High", SERecSpeed.High),
		};
		#endregion

		#region private static readonly List<KeyValuePair<string, SELrnMode>>  SeLearnModes

		private static readonly List<KeyValuePair<string, SELrnMode>> SeLearnModes = new List<KeyValuePair<string, SELrnMode>>
		{
			new KeyValuePair<string, SELrnMode>("LowProfile", SELrnMode.LowProfile),
			new KeyValuePair<string, SELrnMode>("HighProfile", SELrnMode.HighProfile),
			new KeyValuePair<string, SELrnMode>("HighProfileEx", SELrnMode.HighProfileEx),
		};
		#endregion

		/// <summary>
		/// Supplied by the caller and only written to, in SetValues; the form neither creates nor
		/// disposes it.
		/// </summary>
		private readonly SEEngine _engine;

		#region public OptionsForm(SEEngine engine)

		public OptionsForm(SEEngine engine)
		{
			// Must run first, because the comboboxes filled below are created here.
			InitializeComponent();

			_engine = engine;

			// Initialize transform type combobox
			comboTransformType.BeginUpdate();
			// Items go in list order, so SelectedIndex i later resolves to SeRecTransformTypes[i]
			// in BtnOkClick.
			foreach (KeyValuePair<string, SERecTransformType> item in SeRecTransformTypes)
			{
				comboTransformType.Items.Add(item.Key);
			}
			comboTransformType.EndUpdate();

			// Initialize recognition speed combobox
			comboRecSpeeds.BeginUpdate();
			foreach (KeyValuePair<string, SERecSpeed> item in SeRecSpeeds)
			{
				comboRecSpeeds.Items.Add(item.Key);
			}
			comboRecSpeeds.EndUpdate();

			// Initialize learning mode combobox
			comboLearningModes.BeginUpdate();
			foreach (KeyValuePair<string, SELrnMode> item in SeLearnModes)
			{
				comboLearningModes.Items.Add(item.Key);
			}
			comboLearningModes.EndUpdate();

			// Initialize learning feature type combobox
			comboLrnFeatureType.BeginUpdate();
			foreach (KeyValuePair<string, SEFeatureType> item in SeFeatureTypes)
			{
				comboLrnFeatureType.Items.Add(item.Key);
			}
			comboLrnFeatureType.EndUpdate();

			// Initialize recognition feature type combobox
			comboRecFeatureType.BeginUpdate();
			// Uses the same list as the learning combobox, so both share one index-to-value
			// mapping.
			foreach (KeyValuePair<string, SEFeatureType> item in SeFeatureTypes)
			{
				comboRecFeatureType.Items.Add(item.Key);
			}
			comboRecFeatureType.EndUpdate();
		}
		#endregion

		#region private void BtnActiveShapeColorClick(object sender, EventArgs e)

		private void BtnActiveShapeColorClick(object sender, EventArgs e)
		{
			DialogResult result = colorDialog1.ShowDialog();
			// Any result other than Cancel accepts the dialog's color.
			if (result == DialogResult.Cancel)
			{
				return;
			}
			btnActiveShapeColor.BackColor = colorDialog1.Color;
			// BtnOkClick later writes the button's BackColor to the same property, so both paths
			// store the same color.
			Source.Options.Instance.ActiveShapeColor = colorDialog1.Color;
		}
		#endregion

		#region private void BtnInactiveShapeColorClick(object sender, EventArgs e)

		private void BtnInactiveShapeColorClick(object sender, EventArgs e)
		{
			DialogResult result = colorDialog1.ShowDialog();
			if (result == DialogResult.Cancel)
			{
				return;
			}
			btnInactiveShapeColor.BackColor = colorDialog1.Color;
			Source.Options.Instance.InactiveShapeColor = colorDialog1.Color;
		}
		#endregion

		#region private void BtnOkClick(object sender, EventArgs e)

		private void BtnOkClick(object sender, EventArgs e)
		{
			// Setting options
			Source.Options.Instance.ActiveShapeColor = btnActiveShapeColor.BackColor;
			Source.Options.Instance.InactiveShapeColor = btnInactiveShapeColor.BackColor;
			Source.Options.Instance.MatchingThreshold = matchingThresholdUpDown.Value;
			Source.Options.Instance.AutoGenThreshold = autoGenThresholdBox.Checked;

			Source.Options.Instance.GeneralizationTreshold = genThresholdUpDown.Value;
			// Each combobox needs a selection here; an index of -1 would make the list indexer
			// throw.
			Source.Options.Instance.TransformType = SeRecTransformTypes[comboTransformType.SelectedIndex].Value;
			Source.Options.Instance.RecSpeed = SeRecSpeeds[comboRecSpeeds.SelectedIndex].Value;
			Source.Options.Instance.EnhanceMask = cboxMaskEnhancement.Checked;
			Source.Options.Instance.UseTracking = cboxUseTracking.Checked;

			Source.Options.Instance.LearningMode = SeLearnModes[comboLearningModes.SelectedIndex].Value;
			Source.Options.Instance.LearningFeatureType = SeFeatureTypes[comboLrnFeatureType.SelectedIndex].Value;
			// The control has no decimal places, so this holds an integer from 0 to 32768 before
			// conversion.
			Source.Options.Instance.LearningShapeScalingLevel = Convert.ToInt32(nudLrnShapeScalingLevel.Value);
			// With two decimal places, a shown value of 0.25 becomes the double 0.25.
			Source.Options.Instance.LearningImageRescaleFactor = Convert.ToDouble(nudLrnImageRescaleFactor.Value);
			Source.Options.Instance.LearningUseColorInformation = chbLearnUseColorInfo.Checked;

			Source.Options.Instance.RecognitionFeatureType = SeFeatureTypes[comboRecFeatureType.SelectedIndex].Value;
			Source.Options.Instance.RecognitionShapeScalingLevel = Convert.ToInt32(nudRecShapeScalingLevel.Value);
			Source.Options.Instance.RecognitionImageRescaleFactor = Convert.ToDouble(nudRecImageRescaleFactor.Value);
            Source.Options.Instance.TrackingRecognitionPeriod = Convert.ToInt32(nudRecognitionPeriod.Value);
			Source.Options.Instance.RecognitionUseColorInformation = chbRecUseColorInfo.Checked;

			Source.Options.Instance.NumberOfThreads = Convert.ToInt32(nudNumberOfThreads.Value);

			// SetValues reads Options.Instance rather than the controls, so it has to run after
			// all the assignments above; Save then persists what the engine received.
			SetValues();
			Source.Options.Instance.Save();
			// Setting DialogResult closes the modal dialog and returns OK to the caller.
			DialogResult = DialogResult.OK;
		}
		#endregion

		#region private void BtnResetClick(object sender, EventArgs e)

		private void BtnResetClick(object sender, EventArgs e)
		{
			// Order matters: defaults are set, pushed to the engine and saved before LoadValues
			// refreshes the controls from them. The dialog stays open.
			Source.Options.Instance.SetDefault();
			SetValues();
			Source.Options.Instance.Save();
			LoadValues();
		}
		#endregion

		#region private void ComboLrnFeatureTypeSelectedIndexChanged(object sender, EventArgs e)

		private void ComboLrnFeatureTypeSelectedIndexChanged(object sender, EventArgs e)
		{
			// The scaling level is enabled only for Shape; picking Blob or Combined disables it.
			nudLrnShapeScalingLevel.Enabled = SeFeatureTypes[comboLrnFeatureType.SelectedIndex].Value == SEFeatureType.Shape;
		}
		#endregion

		#region private void ComboRecFeatureTypeSelectedIndexChanged(object sender, EventArgs e)

		private void ComboRecFeatureTypeSelectedIndexChanged(object sender, EventArgs e)
		{
			nudRecShapeScalingLevel.Enabled = SeFeatureTypes[comboRecFeatureType.SelectedIndex].Value == SEFeatureType.Shape;
		}
		#endregion

		#region private void ComboRecSpeedsSelectedIndexChanged(object sender, EventArgs e)

		private void ComboRecSpeedsSelectedIndexChanged(object sender, EventArgs e)
		{
			// The -1 check keeps the indexer from throwing when nothing is selected. The period
			// stays enabled in that case and for Low, and is disabled only for High.
			nudRecognitionPeriod.Enabled = comboRecSpeeds.SelectedIndex == -1 || SeRecSpeeds[comboRecSpeeds.SelectedIndex].Value != SERecSpeed.High;
		}
		#endregion

		#region private void OptionsFormLoad(object sender, EventArgs e)

		private void OptionsFormLoad(object sender, EventArgs e)
		{
			// Runs on each show, after the constructor has filled the comboboxes, so the items
			// that LoadValues selects by key already exist.
			LoadValues();
			CenterToParent();
		}
		#endregion

		#region private void LoadValues()

		private void LoadValues()
		{
			btnActiveShapeColor.BackColor = Source.Options.Instance.ActiveShapeColor;
			btnInactiveShapeColor.BackColor = Source.Options.Instance.InactiveShapeColor;
			// Maximum is set before Value because NumericUpDown throws when Value is outside its
			// range, and the designer left the default maximum of 100.
			matchingThresholdUpDown.Maximum = (decimal)Source.Options.Instance.MaxThreshold;
			matchingThresholdUpDown.Value = Source.Options.Instance.MatchingThreshold;
			genThresholdUpDown.Maximum = (decimal)Source.Options.Instance.MaxThreshold;
			genThresholdUpDown.Value = Source.Options.Instance.GeneralizationTreshold;
			cboxMaskEnhancement.Checked = Source.Options.Instance.EnhanceMask;
			cboxUseTracking.Checked = Source.Options.Instance.UseTracking;
			autoGenThresholdBox.Checked = Source.Options.Instance.AutoGenThreshold;
			chbRecUseColorInfo.Checked = Source.Options.Instance.RecognitionUseColorInformation;
			chbLearnUseColorInfo.Checked = Source.Options.Instance.LearningUseColorInformation;

			// The designer ranges apply here: 0 to 32768 for scaling levels, 0.01 to 5 for rescale
			// factors and 1 to 10000 for the period. A saved value outside these ranges throws.
			nudLrnShapeScalingLevel.Value = Source.Options.Instance.LearningShapeScalingLevel;
			nudRecShapeScalingLevel.Value = Source.Options.Instance.RecognitionShapeScalingLevel;
			nudLrnImageRescaleFactor.Value = Convert.ToDecimal(Source.Options.Instance.LearningImageRescaleFactor);
			nudRecImageRescaleFactor.Value = Convert.ToDecimal(Source.Options.Instance.RecognitionImageRescaleFactor);
			nudRecognitionPeriod.Value = Convert.ToDecimal(Source.Options.Instance.TrackingRecognitionPeriod);

			// Value is set before Maximum. Lowering Maximum below the current Value clamps it, so
			// a saved 8 on a 4-core machine shows 4.
			nudNumberOfThreads.Value = Source.Options.Instance.NumberOfThreads;
			nudNumberOfThreads.Maximum = Environment.ProcessorCount;

			// Selecting by key fires SelectedIndexChanged, which updates the dependent controls'
			// Enabled state. If no entry matches, the combobox keeps its previous selection, or
			// none on the first load.
			foreach (var transform in SeRecTransformTypes)
			{
				if (transform.Value == Source.Options.Instance.TransformType)
				{
					comboTransformType.SelectedItem = transform.Key;
					break;
				}
			}

			// Selecting a speed here also enables or disables the period control through
			// ComboRecSpeedsSelectedIndexChanged.
			foreach (var speed in SeRecSpeeds)
			{
				if (speed.Value == Source.Options.Instance.RecSpeed)
				{
					comboRecSpeeds.SelectedItem = speed.Key;
					break;
				}
			}

			foreach (var mode in SeLearnModes)
			{
				if (mode.Value == Source.Options.Instance.LearningMode)
				{
					comboLearningModes.SelectedItem = mode.Key;
					break;
				}
			}

			// Setting the learning feature type here re-evaluates whether the learning scaling
			// level control is enabled.
			foreach (var type in SeFeatureTypes)
			{
				if (type.Value == Source.Options.Instance.LearningFeatureType)
				{
					comboLrnFeatureType.SelectedItem = type.Key;
					break;
				}
			}

			// Setting the recognition feature type here re-evaluates whether the recognition
			// scaling level control is enabled.
			foreach (var type in SeFeatureTypes)
			{
				if (type.Value == Source.Options.Instance.RecognitionFeatureType)
				{
					comboRecFeatureType.SelectedItem = type.Key;
					break;
				}
			}
		}
		#endregion

		#region private void SetValues()

		private void SetValues()
		{
			// The thresholds are stored as decimal in the options and cast to double for the
			// engine.
			_engine.Recognition.Threshold = (double)Source.Options.Instance.MatchingThreshold;
			_engine.Recognition.TransformType = Source.Options.Instance.TransformType;
			_engine.Recognition.Speed = Source.Options.Instance.RecSpeed;
			_engine.Learning.EnhanceMask = Source.Options.Instance.EnhanceMask;
			_engine.Learning.GeneralizationThreshold = (double)Source.Options.Instance.GeneralizationTreshold;
			_engine.Learning.Mode = Source.Options.Instance.LearningMode;
			_engine.Learning.FeatureType = Source.Options.Instance.LearningFeatureType;
			_engine.Learning.ShapeScalingLevel = Source.Options.Instance.LearningShapeScalingLevel;
			_engine.Learning.ImageRescaleFactor = Source.Options.Instance.LearningImageRescaleFactor;
			_engine.Learning.UseColorInformation = Source.Options.Instance.LearningUseColorInformation;

			// Recognition settings are pushed after the learning ones; each engine property is
			// assigned independently of the others.
			_engine.Recognition.UseTracking = Source.Options.Instance.UseTracking;
			_engine.Recognition.FeatureType = Source.Options.Instance.RecognitionFeatureType;
			_engine.Recognition.ShapeScalingLevel = Source.Options.Instance.RecognitionShapeScalingLevel;
			_engine.Recognition.ImageRescaleFactor = Source.Options.Instance.RecognitionImageRescaleFactor;
			_engine.Recognition.TrackingRecognitionPeriod = Source.Options.Instance.TrackingRecognitionPeriod;
			_engine.Recognition.UseColorInformation = Source.Options.Instance.RecognitionUseColorInformation;

			// This is the value that LoadValues capped at Environment.ProcessorCount.
			_engine.NumberOfThreads = Source.Options.Instance.NumberOfThreads;
		}
		#endregion
	}
}
