/*
 * Builds one window around the sample controls that runs a single learning or recognition task at
 * a time over a set of loaded image files. Options are read from the per-user settings file and
 * copied into the engine, and the database is loaded, before any task can start. StartTask closes
 * the current task first, then loads the files, creates the task and shows image 0. ShowImage
 * hands each image to both the selection box and the task, then shows the task's selections.
 * FinishTask, which runs on every new task, on Save model and on closing the form, can be refused
 * by the task; the form then stays as it is.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Neurotec.Images;
using Neurotec.Samples.Controls;
using Neurotec.Samples.Forms;
using Neurotec.Samples.Source;
using Neurotec.Samples.Tasks;
using Neurotec.SentiSight;

namespace Neurotec.Samples.Example
{
	/// <summary>
	/// One window over the sample library: learn a model on image files (drawn with the
	/// create/edit tool, adjusted with the transform tool) into the database, then recognize the
	/// database's models in other image files.
	/// </summary>
	internal class ExampleForm : Form
	{
		private readonly SEEngine _engine = new SEEngine();
		private readonly Database _database = new Database();
		private readonly ObjectSelectionBox _box = new ObjectSelectionBox { Dock = DockStyle.Fill };
		private readonly ToolStripStatusLabel _status = new ToolStripStatusLabel();
		/// <summary>
		/// Set only once a load succeeds, and read by ShowImage only while _task is not null.
		/// </summary>
		private ImageLoader _loader;
		private Task _task;
		/// <summary>
		/// Index of the image on screen; -1 after a task starts until its first image is shown.
		/// </summary>
		private int _index;

		private ExampleForm()
		{
			Text = "Sample library example";
			Width = 900;
			Height = 650;
			Options.Load(Path.Combine(Utils.GetUserLocalDataDir("SentiSightSample"), "SentiSightExample.cfg"));
			_engine.Recognition.Threshold = (double)Options.Instance.MatchingThreshold;
			_engine.Recognition.TransformType = Options.Instance.TransformType;
			_engine.Learning.GeneralizationThreshold = (double)Options.Instance.GeneralizationTreshold;
			// Subscribed before Load, so any change that Load reports already reaches the status
			// bar.
			_database.OnDatabaseChanged += d => _status.Text = string.Format("{0} model(s) in the database", d.Count);
			_database.Load();

			ToolStrip tools = new ToolStrip();
			tools.Items.Add("Learn...", null, (s, e) => StartTask(true));
			tools.Items.Add("Recognize...", null, (s, e) => StartTask(false));
			tools.Items.Add("Save model", null, (s, e) => FinishTask());
			tools.Items.Add("< Previous", null, (s, e) => ShowImage(_index - 1));
			tools.Items.Add("Next >", null, (s, e) => ShowImage(_index + 1));
			tools.Items.Add("Pan", null, (s, e) => _box.Tool = new PanTool(_box));
			tools.Items.Add("Transform", null, (s, e) => _box.Tool = new TransformTool(_box));
			tools.Items.Add("Draw", null, (s, e) => _box.Tool = new DrawSelectionTool(_box));
			tools.Items.Add("Options...", null, (s, e) => new OptionsForm(_engine).ShowDialog(this));
			StatusStrip statusStrip = new StatusStrip();
			statusStrip.Items.Add(_status);
			Controls.Add(_box);
			Controls.Add(tools);
			Controls.Add(statusStrip);
			_box.Tool = new PanTool(_box);
		}

		private void StartTask(bool learn)
		{
			ImageFileLoader loader = new ImageFileLoader();
			// FinishTask runs first, so the previous task is already closed even when the user
			// then cancels the file dialog or the load fails.
			if (!FinishTask() || loader.ShowDialog(this, false) != DialogResult.OK || !loader.Load()) return;
			_loader = loader;
			_task = learn ? (Task)new LearnTask(_engine, loader.ImageCount, _database) : new RecognizeTask(_engine, loader.ImageCount, _database);
			// Learning starts with the draw tool, so the user can outline the object at once;
			// recognition only needs panning.
			_box.Tool = learn ? (Tool)new DrawSelectionTool(_box) : new PanTool(_box);
			// If the loader holds no images, ShowImage(0) returns at once and _index stays -1.
			_index = -1;
			ShowImage(0);
		}

		/// <summary>
		/// A learning task asks whether to save its model, and for the model's ID, as it closes.
		/// </summary>
		private bool FinishTask()
		{
			if (_task == null) return true;
			// A task that refuses to close is kept unchanged, and the false result both stops
			// StartTask and cancels the form's closing.
			if (!_task.OnClose(this, true)) return false;
			_task.Dispose();
			_task = null;
			// The box's task and image are cleared after disposal, so the box keeps no reference
			// to the disposed task.
			_box.Task = null;
			_box.SetData(null);
			return true;
		}

		private void ShowImage(int index)
		{
			// Out-of-range indexes do nothing, which makes Previous on the first image and Next on
			// the last one no-ops.
			if (_task == null || index < 0 || index >= _loader.ImageCount) return;
			using (NImage image = _loader.GetImage(index))
			{
				string quality;
				_box.SetData(image);
				_task.SetCurrentImage(index, image, out quality);
				_index = index;
				ObjectSelections selections = _task.ObjectSelections;
				_box.SetObjectSelections(selections);
				_box.Task = _task;
				// Quality text from the task wins; otherwise the count is shown, e.g. index 0 of 5
				// with 3 selections gives "Image 1 of 5: found 3 object(s)".
				_status.Text = string.Format("Image {0} of {1}: {2}", index + 1, _loader.ImageCount,
					quality != null ? "last image's quality " + quality : selections.Count > 0 ? string.Format("found {0} object(s)", selections.Count) : "no objects found");
			}
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			e.Cancel = !FinishTask();
			base.OnFormClosing(e);
		}

		[STAThread]
		private static void Main()
		{
			Application.EnableVisualStyles();
			Application.Run(new ExampleForm());
		}
	}
}
