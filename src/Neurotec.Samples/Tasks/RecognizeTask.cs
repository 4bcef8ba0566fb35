/*
 * Runs recognition over a series of images against models stored in the database. The constructor
 * loads every record into a model, keeping models and ids in parallel lists by record index, and
 * registers the checked ones with the engine. OnCheckedChanged later adds or removes one of them
 * by that same index. Each read of ObjectSelections discards the current image's selections and
 * recognizes again, labelling every result with its model id and either its score or "Tracked".
 * Dispose unregisters every model id the recognizer reports and disposes the loaded models.
 */
using System;
using System.Collections.Generic;

using Neurotec.SentiSight;
using Neurotec.Images;

using Neurotec.Samples.Controls;
using Neurotec.Samples.Source;
using Neurotec.Samples.Properties;
using Neurotec.Samples.Forms;

namespace Neurotec.Samples.Tasks
{
	public class RecognizeTask : Task
	{
		private readonly SEEngine _engine;
		private readonly int _imageCount;
		private readonly int _modelCount;

		private readonly List<ObjectSelections> _objectSelArray;
		private readonly List<SEModel> _models;
		private readonly List<string> _ids;

		private int _imageIndex;
		private NImage _image;

		public RecognizeTask(SEEngine engine, int imageCount, Database database)
		{
			this._objectSelArray = new List<ObjectSelections>(imageCount);
			this._models = new List<SEModel>(database.Count);
			this._ids = new List<string>(database.Count);
			// The model count is fixed here, so records appended to the database later are neither
			// loaded nor disposed by this task.
			this._modelCount = database.Count;

			this._imageIndex = -1;
			this._imageCount = imageCount;
			this._engine = engine;

			for (int i = 0; i < imageCount; i++)
				this._objectSelArray.Add(new ObjectSelections());

			for (int i = 0; i < database.Count; i++)
			{
				SEModel model = engine.CreateModel();
				Record record = database.GetRecord(i);
				model.Load(record.Template);
				this._models.Add(model);
				this._ids.Add(record.TemplateId);
				if (record.Checked)
				{
					// Only checked records are registered; a status other than Ok throws, naming
					// the status.
					SEStatus status = engine.Recognition.AddModel(model, record.TemplateId);
					if (status != SEStatus.Ok)
						throw new Exception(string.Format("Failed to add model to recognition. Reason: {0}", status));
				}
			}
		}

		/// <summary>
		/// index is the record position, matching the order of _models and _ids built in the
		/// constructor.
		/// </summary>
		public override void OnCheckedChanged(int index, bool check)
		{
			if (check)
			{
				SEStatus status = _engine.Recognition.AddModel(this._models[index], this._ids[index]);
				if (status != SEStatus.Ok)
					throw new Exception(string.Format("Failed to add model to recognition. Reason: {0}", status));
			}
			else
			{
				_engine.Recognition.RemoveModel(this._ids[index]);
			}
		}

		public override int Count
		{
			get { return this._imageCount; }
		}

		public override void SetCurrentImage(int imageIndex, NImage image, out string qualityString)
		{
			qualityString = null;
			this._imageIndex = imageIndex;
			if (this._image != null)
			{
				this._image.Dispose();
			}
			// Requires a non-null image; the clone belongs to this task and is disposed on the
			// next call or in Dispose.
			this._image = image.Clone() as NImage;
		}

		public override void ClearObjectSelections()
		{
			foreach (var objSel in _objectSelArray)
			{
				objSel.Clear();
			}
		}

		public override ObjectSelections ObjectSelections
		{
			get
			{
				// Every read rebuilds the list and runs recognition again, so callers should keep
				// the returned object rather than re-read the property.
				if (this._objectSelArray[this._imageIndex] != null)
				{
					this._objectSelArray[this._imageIndex].Clear();
					this._objectSelArray[this._imageIndex] = null;
				}
				this._objectSelArray[this._imageIndex] = new ObjectSelections();
				// When no models are registered, recognition is skipped and an empty selection
				// list is returned.
				int modelIDsLenght = this._engine.Recognition.GetModelIds().Length;
				if (modelIDsLenght > 0)
				{
					bool recognized = this._engine.Recognition.Recognize(_image);
					if (recognized)
					{
						SEEngine.SERecognition.RecognitionDetailsCollection collection = _engine.Recognition.RecognitionDetails;
						for (int i = 0; i < collection.Count; i++)
						{
							SERecognitionDetails details = collection[i];
							ObjectSelection objectSelection = new ObjectSelection(0, details.Score, (SEShape)details.Shape.Clone(), false);
							// The score is truncated by the int cast: a model id "cup" with score
							// 87.6 gives the label "cup (87)".
							objectSelection.Details = details.IsTracked ? string.Format("{0} (Tracked)", details.ModelId) : string.Format("{0} ({1})", details.ModelId, (int)details.Score);
							_objectSelArray[_imageIndex].Add(objectSelection);
						}
					}
				}
				return this._objectSelArray[this._imageIndex];
			}
		}

		public override void Dispose()
		{
			// Removes every id the recognizer reports before the models themselves are disposed
			// below.
			foreach (object id in this._engine.Recognition.GetModelIds())
				this._engine.Recognition.RemoveModel(id);
			for (int i = 0; i < this._modelCount; i++)
				this._models[i].Dispose();
			for (int i = 0; i < this._imageCount; i++)
			{
				if (this._objectSelArray[i] != null)
				{
					this._objectSelArray[i].Clear();
					this._objectSelArray[i] = null;
				}
			}
			if (this._image != null)
				this._image.Dispose();
		}
	}
}
