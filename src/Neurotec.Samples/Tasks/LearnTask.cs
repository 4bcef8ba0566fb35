/*
 * Builds one SentiSight model from a series of images. Each image's object selections sit in a
 * list indexed by image position, and switching images commits the previous image's selections
 * into the model. Once the model holds something, an image without selections is run through
 * recognition to pre-fill shapes. Closing commits again, asks whether to save, prompts for a
 * unique identifier and appends the saved model bytes to the database. SetCurrentImage must run
 * before ObjectSelections, ClearFrame or ReloadFrame, since they index by the current image.
 */
using System.Collections.Generic;
using System.Windows.Forms;

using Neurotec.SentiSight;
using Neurotec.Images;

using Neurotec.Samples.Controls;
using Neurotec.Samples.Forms;
using Neurotec.Samples.Source;

namespace Neurotec.Samples.Tasks
{
	public class LearnTask : Task
	{
		private readonly SEEngine _engine;
		private SEModel _model;
		private NImage _image;
		private int _imageIndex;
		private readonly List<ObjectSelections> _objectSelArray;
		private readonly int _imageCount;
		private readonly Database _database;

		public LearnTask(SEEngine engine, int imageCount, Database database)
		{
			this._engine = engine;
			this._database = database;
			// -1 means no image has been shown yet; OnClose then closes at once with nothing to
			// save.
			this._imageIndex = -1;
			this._imageCount = imageCount;
			// Pre-filled with nulls so every image index has a slot; ObjectSelections creates each
			// slot on first use.
			this._objectSelArray = new List<ObjectSelections>(imageCount);
			for (int i = 0; i < imageCount; i++)
				this._objectSelArray.Add(null);
			this._model = engine.CreateModel();
		}

		public SEModel Model
		{
			get { return this._model; }
		}

		public override int Count
		{
			get { return this._imageCount; }
		}

		public override bool OnClose(IWin32Window window, bool canCancel, out string quality)
		{
			quality = null;
			if (this._imageIndex == -1)
				return true;

			// Commits pending selections first so the IsEmpty check below counts them.
			if ((this._objectSelArray[this._imageIndex] != null) && (this._image != null))
				this._objectSelArray[this._imageIndex].Commit(this._engine, this._model, this._image, out quality);

			// With an empty model, a cancellable close just closes without saving; a forced close
			// is refused with a message.
			if (this._model.IsEmpty)
			{
				if (canCancel)
				{
					return true;
				}
				else
				{
					MessageBox.Show(window, "Model is empty. Please add at least one shape to model.");
					return false;
				}
			}

			// Yes falls through to saving, No closes without saving, and Cancel keeps the task
			// open.
			if (canCancel)
			{
				DialogResult dialogResult = MessageBox.Show("Do you want to save the model?", "Model close", MessageBoxButtons.YesNoCancel);
				switch (dialogResult)
				{
					case DialogResult.Cancel:
						return false;
					case DialogResult.No:
						return true;
					default:
						break;
				}
			}

			string id;
			TextEntryForm idForm;
			// Repeats until the user gives a non-empty identifier that is not already in the
			// database; dismissing the dialog returns false and keeps the task open.
			while (true)
			{
				idForm = new TextEntryForm("Enter identifier for the model:", "Enter ID", "New ID");
				if (idForm.ShowDialog(window) != DialogResult.OK)
					return false;

				id = idForm.Value;

				if (string.IsNullOrEmpty(id))
				{
					MessageBox.Show("Empty identifier is not allowed.");
					continue;
				}

				bool found = false;
				// Linear scan of every record using an exact, case-sensitive string comparison.
				for (int i = 0; i < this._database.Count; i++)
				{
					if (this._database.GetRecord(i).TemplateId == id)
					{
						found = true;
						break;
					}
				}

				if (!found)
					break;

				MessageBox.Show("Model with such identifier already exist. Please enter a different one.");
			}

			if ((this._imageIndex >= 0) && (this._objectSelArray[this._imageIndex] != null) && (this._image != null))
				this._objectSelArray[this._imageIndex].Commit(this._engine, this._model, this._image, out quality);
			// The model is serialized to a byte array, which is stored in the database under the
			// chosen id.
			byte[] modelData = this._model.Save().ToArray();
			_database.Append(id, modelData);

			return true;
		}

		public override void SetCurrentImage(int imageIndex, NImage image, out string quality)
		{
			quality = null;
			// Commits the outgoing image's selections against that image before it is replaced.
			if (this._imageIndex >= 0 && this._objectSelArray[this._imageIndex] != null && this._image != null)
				this._objectSelArray[this._imageIndex].Commit(this._engine, this._model, this._image, out quality);
			if (this._image != null)
			{
				this._image.Dispose();
				this._image = null;
			}
			if (image != null)
			{
				// The task keeps its own clone, which is disposed on the next switch or in
				// Dispose.
				this._image = image.Clone() as NImage;
			}
			this._imageIndex = imageIndex;
		}

		public override ObjectSelections ObjectSelections
		{
			get
			{
				// Refills the selections when the slot is null, or when it is valid but empty; a
				// slot marked invalid by ClearFrame stays empty instead of being refilled by
				// recognition.
				if (_objectSelArray[this._imageIndex] == null || (!this._objectSelArray[this._imageIndex].IsInvalid && this._objectSelArray[this._imageIndex].Count == 0))
				{
					if (this._objectSelArray[_imageIndex] == null)
						_objectSelArray[this._imageIndex] = new ObjectSelections();
					LearnObjectSelections(_objectSelArray[this._imageIndex]);
					this._objectSelArray[this._imageIndex].ActivateFirstSelection();
				}
				return this._objectSelArray[this._imageIndex];
			}
		}

		public override void ClearFrame()
		{
			ClearFrame(true);
		}

		public override void ReloadFrame()
		{
			if (this._objectSelArray[this._imageIndex] != null)
			{
				// Passing false keeps the slot valid so the re-learned selections below are shown.
				ClearFrame(false);
				LearnObjectSelections(this._objectSelArray[this._imageIndex]);
				this._objectSelArray[this._imageIndex].ActivateFirstSelection();
			}
		}

		private void ClearFrame(bool markAsInvalid)
		{
			if (this._objectSelArray[this._imageIndex] != null)
			{
				// Deletes the selections one at a time, activating the first each pass, until none
				// is active.
				do
				{
					this._objectSelArray[this._imageIndex].ActivateFirstSelection();
					this._objectSelArray[this._imageIndex].DeleteActiveSelection(this._engine, this._model, this._engine);
				} while (this._objectSelArray[this._imageIndex].Active != null);
				// The public ClearFrame passes true so ObjectSelections will not auto-fill this
				// image again.
				this._objectSelArray[this._imageIndex].IsInvalid = markAsInvalid;
			}
		}

		private void LearnObjectSelections(ObjectSelections objectSelections)
		{
			// Until a shape has been committed, there is nothing to recognize against, so no
			// selections are added.
			if (this._model.IsEmpty)
				return;

			bool recognized = this._engine.Recognition.Recognize(_image);
			if (!recognized)
				return;

			int count = this._engine.Recognition.RecognitionDetails.Count;
			for (int i = 0; i < count; i++)
			{
				SERecognitionDetails details = _engine.Recognition.RecognitionDetails[i];
				// Each recognition result becomes a selection holding a clone of its shape.
				objectSelections.Add(new ObjectSelection(0, 0, (SEShape)details.Shape.Clone(), true));
			}
		}

		public override void Dispose()
		{
			// Unregisters the model from recognition only if the recognizer reports any model ids.
			if (this._engine.Recognition.GetModelIds().Length > 0)
				this._engine.Recognition.RemoveModel(this._engine);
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
			// The model is disposed here, so Model must not be used after Dispose.
			this._model.Dispose();
		}
	}
}
