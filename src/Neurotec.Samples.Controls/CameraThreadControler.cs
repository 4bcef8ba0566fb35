/*
 * Runs a camera's frame loop on a BackgroundWorker and hands each frame to subscribers. Start
 * begins capturing and launches the worker. DoWork then pulls frames until cancellation is
 * requested or the camera stops capturing, and it disposes each frame once the OnFrameCaptured
 * handlers return. RunWorkerCompleted raises OnCameraStopped. Stop requests cancellation and waits
 * for the worker to finish. The camera can be replaced only while the worker is idle.
 */
using System;
using System.ComponentModel;
using Neurotec.Images;
using Neurotec.Devices;
using System.Windows.Forms;

namespace Neurotec.Samples
{

	public delegate void CameraStopped();
	public delegate void CameraFrameCaptured(NImage image);

	public class CameraThreadControler
	{
		private readonly BackgroundWorker _backgroundWorker;
		private NCamera _camera;
		public event CameraFrameCaptured OnFrameCaptured;
		public event CameraStopped OnCameraStopped;

		public NCamera Camera
		{
			get { return _camera; }
			set
			{
				// DoWork reads _camera on every pass, so replacing it mid-loop is refused while
				// the worker is busy.
				if (!_backgroundWorker.IsBusy)
				{
					_camera = value;
				}
				else
				{
					throw new Exception("Can not set camera. Previously set camera is still busy.");
				}
			}
		}

		#region public CameraThreadControler()

		public CameraThreadControler()
		{
			_backgroundWorker = new BackgroundWorker();
			_backgroundWorker.WorkerReportsProgress = true;
			_backgroundWorker.WorkerSupportsCancellation = true;
			_backgroundWorker.DoWork += DoWork;
			_backgroundWorker.RunWorkerCompleted += RunWorkerCompleted;
		}

		#endregion public CameraThreadControler()

		#region void DoWork(object sender, DoWorkEventArgs e)

		private void DoWork(object sender, DoWorkEventArgs e)
		{
			BackgroundWorker worker = sender as BackgroundWorker;
			if (worker == null) return;
			// The loop ends either on Stop's cancellation request or when the camera itself stops
			// capturing.
			while (!worker.CancellationPending && _camera.IsCapturing)
			{
			    // Handlers run on the worker thread, and the frame is disposed as soon as they
			    // return, so a handler that keeps the image must copy it.
			    using (NImage image = _camera.GetFrame())
			    {
                    if (null != OnFrameCaptured) OnFrameCaptured(image);
			    }
			}
			// Capture is stopped here, on the worker thread, when the loop ends; after an error,
			// in RunWorkerCompleted.
			_camera.StopCapturing();
		}

		#endregion void DoWork(object sender, DoWorkEventArgs e)

		#region void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)

		private void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			// If GetFrame or a handler threw, DoWork never reached its own StopCapturing call, so
			// capturing is stopped here.
			if (e.Error != null)
			{
				_camera.StopCapturing();
				MessageBox.Show(e.Error.Message);
			}
			if (null != OnCameraStopped) OnCameraStopped();
		}

		#endregion void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)

		#region public bool Start()

		public bool Start()
		{
			// Capturing starts before the worker so that the IsCapturing test in DoWork passes on
			// its first check.
			if (_backgroundWorker.IsBusy) return false;
			_camera.StartCapturing();
			_backgroundWorker.RunWorkerAsync();
			return true;
		}

		#endregion public bool Start()

		#region public void Stop()

		public void Stop()
		{
			if (_backgroundWorker.WorkerSupportsCancellation) _backgroundWorker.CancelAsync();
			// DoEvents keeps processing messages while waiting, so the worker's completion can be
			// delivered to this thread and IsBusy can clear.
			while (_backgroundWorker.IsBusy) { Application.DoEvents(); }
		}

		#endregion public void Stop()

	}
}
