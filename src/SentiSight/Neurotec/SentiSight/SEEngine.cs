/*
 * Wraps a native SentiSight engine handle and splits its operations into three parts: learning,
 * recognition and separation. Each part is created once in the private constructor, and all three
 * hold the same engine as owner. Every native call receives the engine's SafeHandle, so the three
 * parts act on one shared native state, and their settings are read and written as named
 * properties on the engine itself. Images, models and buffers that native calls produce arrive as
 * raw handles and are wrapped in managed objects, and the handle is disposed if wrapping fails.
 * The static constructor registers the native type functions with NTypeMap before any engine is
 * built from a handle.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Neurotec.Collections.ObjectModel;
using Neurotec.Geometry;
using Neurotec.Images;
using Neurotec.Interop;
using Neurotec.IO;

namespace Neurotec.SentiSight
{
	/// <summary>
	/// Entry point for SentiSight library. Serves as parameters holder for image enrollment, recognition and separation.
	/// </summary>
	public sealed class SEEngine : NObject
	{
		#region Nested classes

		/// <summary>
		/// Groups the enrollment calls: images are added to an SEModel, added entries are removed
		/// by reference id, and the model can be generalized. It holds no state of its own, and
		/// every call and setting goes through the owning engine.
		/// </summary>
		public sealed class SELearning : NObjectPartBase
		{
			#region Constants

			/// <summary>
			/// Numeric parameter ids for the learning settings, 50100 to 50106. The properties
			/// below use name strings, not these ids.
			/// </summary>
			public const ushort ParameterEnhanceMask = 50100;
			public const ushort ParameterMode = 50101;
			public const ushort ParameterGeneralizationThreshold = 50102;
			public const ushort ParameterFeatureType = 50103;
			public const ushort ParameterShapeScalingLevel = 50104;
			public const ushort ParameterImageRescaleFactor = 50105;
			public const ushort ParameterUseColorInformation = 50106;

			#endregion

			#region Static native methods

			/// <summary>
			/// Each native entry point takes the engine handle first and returns an int result code
			/// that is passed to NResult.Check.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SELrnAddToModel")]
			private static extern int SELrnAddToModel(HNObject hEngine, HNObject hModel, HNObject hImage,
				out uint refId, out SEStatus status);
			/// <summary>
			/// The Ex form fills refIds and statuses arrays that the caller allocates with count
			/// entries.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SELrnAddToModelEx")]
			private static extern int SELrnAddToModelEx(HNObject hEngine, HNObject hModel, HNObject hImage, int count, IntPtr arhMasks, IntPtr arhShapes,
				[Out] uint[] refIds, [Out] SEStatus[] statuses);
			[DllImport("SentiSight", EntryPoint = "SELrnRemoveFromModel")]
			private static extern int SELrnRemoveFromModel(HNObject hEngine, HNObject hModel, uint refId);
			[DllImport("SentiSight", EntryPoint = "SELrnGeneralizeModel")]
			private static extern int SELrnGeneralizeModel(HNObject hEngine, HNObject hModel, out SEStatus status);

			#endregion

			#region Constructors

			internal SELearning(SEEngine owner)
				: base(owner)
			{
			}

			#endregion

			#region Public methods

			/// <summary>
			/// Learns image of an object as belonging to a certain appearance model.
			/// </summary>
			public SEStatus AddToModel(SEModel model, NImage image, out uint refId)
			{
				// Both arguments are checked before any native call. The refId written here
				// identifies the added entry and is the value RemoveFromModel takes to remove it
				// again.
				if (model == null) throw new ArgumentNullException("model");
				if (image == null) throw new ArgumentNullException("image");

				SEStatus status;
				NResult.Check(SELrnAddToModel(_owner.SafeHandle, model.SafeHandle, image.SafeHandle, out refId, out status));
				return status;
			}

			/// <summary>
			/// Adds one image together with a set of masks, shapes or both, and returns one status
			/// per entry.
			/// </summary>
			public SEStatus[] AddToModel(SEModel model, NImage image, NImage[] masks, SEShape[] shapes, out uint[] refIds)
			{
				if (model == null) throw new ArgumentNullException("model");
				if (image == null) throw new ArgumentNullException("image");
				// Null arrays count as empty. For example, 3 masks and no shapes give count 3, 3
				// masks and 2 shapes throw, and both null give count 0. So count is the length of
				// whichever array is non-empty, or the length both share.
				int maskCount = masks == null ? 0 : masks.Length;
				int shapeCount = shapes == null ? 0 : shapes.Length;
				if (maskCount != 0 && shapeCount != 0 && maskCount != shapeCount) throw new ArgumentException("masks and shapes lengths are different");
				int count = Math.Max(maskCount, shapeCount);
				// Both arrays are allocated here so the native side can write one entry per mask
				// or shape, matched by index.
				refIds = new uint[count];
				SEStatus[] statuses = new SEStatus[count];
				// Both managed arrays are converted to native handle arrays that exist only for
				// this call and are disposed by the using blocks afterward.
				using (NObjectArray<NImage> maskNativeArray = new NObjectArray<NImage>(masks))
				using (NObjectArray<SEShape> shapeNativeArray = new NObjectArray<SEShape>(shapes))
					NResult.Check(SELrnAddToModelEx(_owner.SafeHandle, model.SafeHandle, image.SafeHandle, count, maskNativeArray.Ptr, shapeNativeArray.Ptr, refIds, statuses));
				return statuses;
			}

			/// <summary>
			/// Removes enrolled rule from model.
			/// </summary>
			public void RemoveFromModel(SEModel model, uint refId)
			{
				// Only the model is validated; refId is sent unchanged.
				if (model == null) throw new ArgumentNullException("model");
				
				NResult.Check(SELrnRemoveFromModel(_owner.SafeHandle, model.SafeHandle, refId));
			}

			/// <summary>
			/// Changes model to generalized mode, transforming all currently enrolled rules to generalized ones.
			/// Call this function when all learning data has been added to model and no further enrollment is planned.
			/// Generalized mode should be turned off in order to learn new objects, if any.
			/// </summary>
			public SEStatus GeneralizeModel(SEModel model)
			{
				// The returned SEStatus carries the native outcome, and no new model object is
				// returned.
				if (model == null) throw new ArgumentNullException("model");

				SEStatus status;
				NResult.Check(SELrnGeneralizeModel(_owner.SafeHandle, model.SafeHandle, out status));
				return status;
			}

			#endregion

			#region Public properties

			/// <summary>
			/// Each learning setting is stored on the owning engine under a name string. Most of
			/// these keys carry an Lrn prefix, while the recognition part's matching settings use
			/// Rec-prefixed keys, so setting FeatureType here does not change
			/// Recognition.FeatureType.
			/// </summary>
			public bool EnhanceMask
			{
				get { return _owner.GetProperty<bool>("EnhanceMask"); }
				set { _owner.SetProperty<bool>("EnhanceMask", value); }
			}

			public SELrnMode Mode
			{
				// Mode is stored under "LrnMode", not under its property name.
				get { return _owner.GetProperty<SELrnMode>("LrnMode"); }
				set { _owner.SetProperty<SELrnMode>("LrnMode", value); }
			}

			public double GeneralizationThreshold
			{
				get { return _owner.GetProperty<double>("GeneralizationThreshold"); }
				set { _owner.SetProperty<double>("GeneralizationThreshold", value); }
			}

			public SEFeatureType FeatureType
			{
				get { return _owner.GetProperty<SEFeatureType>("LrnFeatureType"); }
				set { _owner.SetProperty<SEFeatureType>("LrnFeatureType", value); }
			}

			public int ShapeScalingLevel
			{
				get { return _owner.GetProperty<int>("LrnShapeScalingLevel"); }
				set { _owner.SetProperty<int>("LrnShapeScalingLevel", value); }
			}

			public double ImageRescaleFactor
			{
				get { return _owner.GetProperty<double>("LrnImageRescaleFactor"); }
				set { _owner.SetProperty<double>("LrnImageRescaleFactor", value); }
			}

			public bool UseColorInformation
			{
				get { return _owner.GetProperty<bool>("LrnUseColorInformation"); }
				set { _owner.SetProperty<bool>("LrnUseColorInformation", value); }
			}

			#endregion
		}

		/// <summary>
		/// Groups recognition: models are registered under ids the caller chooses, images are
		/// recognized against the registered models, and the tracking image size and settings are
		/// exposed. Like the other parts, it forwards everything to the owning engine's handle.
		/// </summary>
		public sealed class SERecognition : NObjectPartBase
		{
			#region Nested classes

			/// <summary>
			/// Read-only collection whose count, single items and bulk fetch all come from the
			/// engine handle through the three native calls below. It stores no items itself.
			/// </summary>
			public sealed class RecognitionDetailsCollection : NObjectReadOnlyCollection<SERecognitionDetails>
			{
				#region Static native methods

				[DllImport("SentiSight", EntryPoint = "SERecGetRecognitionDetailsCount")]
				private static extern int SERecGetRecognitionDetailsCount(HNObject hEngine, out int count);
				[DllImport("SentiSight", EntryPoint = "SERecGetRecognitionDetailsEx")]
				private static extern int SERecGetRecognitionDetailsEx(HNObject hEngine, int index, out HNObject hValue);
				[DllImport("SentiSight", EntryPoint = "SERecGetAllRecognitionDetailsEx")]
				private static extern int SERecGetAllRecognitionDetailsEx(HNObject hEngine, IntPtr arhValues, int valuesLength);

				#endregion

				#region Constructors

				internal RecognitionDetailsCollection(SEEngine owner)
					: base(owner)
				{
				}

				#endregion

				#region Protected methods

				/// <summary>
				/// The handle passed in is the one the base collection holds, which is the engine
				/// given to the constructor.
				/// </summary>
				protected override int GetNative(HNObject handle, int index, out HNObject hValue)
				{
					return SERecGetRecognitionDetailsEx(handle, index, out hValue);
				}

				protected override int GetAllNative(HNObject handle, IntPtr arValues, int valuesLength)
				{
					return SERecGetAllRecognitionDetailsEx(handle, arValues, valuesLength);
				}

				protected override int GetCountNative(HNObject handle, out int value)
				{
					return SERecGetRecognitionDetailsCount(handle, out value);
				}

				#endregion

				/// <summary>
				/// Reports that GetAllNative is available for fetching every item in one native
				/// call.
				/// </summary>
				protected override bool SupportsGetAll
				{
					get { return true; }
				}
			}

			#endregion

			#region Constants

			/// <summary>
			/// Recognition parameter ids. 50206 is missing from this run because the engine-level
			/// ParameterNumberOfThreads uses it.
			/// </summary>
			public const ushort ParameterUseTracking = 50200;
			public const ushort ParameterSpeed = 50201;
			public const ushort ParameterTransformType = 50202;
			public const ushort ParameterThreshold = 50203;
			public const ushort ParameterFeatureType = 50204;
			public const ushort ParameterShapeScalingLevel = 50205;
			public const ushort ParameterImageRescaleFactor = 50207;
			public const ushort ParameterTrackingRecognitionPeriod = 50208;
			public const ushort ParameterUseColorInformation = 50209;

			#endregion

			#region Static native methods

			/// <summary>
			/// The N variants take the model id as a handle to an NValue rather than as a plain
			/// number.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SERecAddModelExN")]
			private static extern int SERecAddModelExN(HNObject hEngine, HNObject hModel, HNObject hModelId, out SEStatus status);
			[DllImport("SentiSight", EntryPoint = "SERecRemoveModelN")]
			private static extern int SERecRemoveModelN(HNObject hEngine, HNObject hModelId);
			[DllImport("SentiSight", EntryPoint = "SERecRemoveAllModels")]
			private static extern int SERecRemoveAllModels(HNObject hEngine);
			[DllImport("SentiSight", EntryPoint = "SERecGetModelIdsN")]
			private static extern int SERecGetModelIdsN(HNObject hEngine, IntPtr arhModelIds, int modelIdsLength);
			[DllImport("SentiSight", EntryPoint = "SERecRecognizeImageEx")]
			private static extern int SERecRecognizeImageEx(HNObject hEngine, HNObject hImage, out bool isRecognized);
			/// <summary>
			/// The resolution values have native getters only; they can be set only through
			/// SERecSetTrackingImageSizeEx.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SERecGetTrackingImageSize")]
			private static extern int SERecGetTrackingImageSize(HNObject hEngine, out Size value);
			[DllImport("SentiSight", EntryPoint = "SERecGetTrackingImageHorizontalResolution")]
			private static extern int SERecGetTrackingImageHorizontalResolution(HNObject hEngine, out float value);
			[DllImport("SentiSight", EntryPoint = "SERecGetTrackingImageVerticalResolution")]
			private static extern int SERecGetTrackingImageVerticalResolution(HNObject hEngine, out float value);
			[DllImport("SentiSight", EntryPoint = "SERecGetTrackingImageResolutionIsAspectRatio")]
			private static extern int SERecGetTrackingImageResolutionIsAspectRatio(HNObject hEngine, out bool value);
			[DllImport("SentiSight", EntryPoint = "SERecSetTrackingImageSize")]
			private static extern int SERecSetTrackingImageSize(HNObject hEngine, [In] ref Size value);
			[DllImport("SentiSight", EntryPoint = "SERecSetTrackingImageSizeEx")]
			private static extern int SERecSetTrackingImageSizeEx(HNObject hEngine, [In] ref Size size, float horizontalResolution, float verticalResolution, bool resolutionIsAspectRatio);

			#endregion

			#region Fields

			/// <summary>
			/// Created once and reused, so RecognitionDetails returns the same collection object on
			/// every read.
			/// </summary>
			private readonly RecognitionDetailsCollection _recognitionDetails;

			#endregion

			#region Constructors

			internal SERecognition(SEEngine owner)
				: base(owner)
			{
				// The collection receives the engine rather than this part, because its native
				// calls need the engine handle.
				_recognitionDetails = new RecognitionDetailsCollection(owner);
			}

			#endregion

			#region Public methods

			public SEStatus AddModel(SEModel model, object modelId)
			{
				if (model == null)
					throw new ArgumentNullException("model");

				// modelId is wrapped by NValue.FromObject, and the using block disposes that
				// wrapper once the native call has returned.
				using (var idValue = NValue.FromObject(modelId))
				{
					SEStatus status;
					NResult.Check(SERecAddModelExN(_owner.SafeHandle, model.SafeHandle, NObject.ToHandle(idValue), out status));
					return status;
				}
			}

			/// <summary>
			/// Looks the model up by the same kind of id that was passed to AddModel, converted
			/// through NValue again.
			/// </summary>
			public void RemoveModel(object modelId)
			{
				using (var idValue = NValue.FromObject(modelId))
				{
					NResult.Check(SERecRemoveModelN(_owner.SafeHandle, NObject.ToHandle(idValue)));
				}
			}

			/// <summary>
			/// Removes all models from engine's recognition database.
			/// </summary>
			public void RemoveAllModels()
			{
				// Clears the recognition models in one native call instead of removing ids one by
				// one.
				NResult.Check(SERecRemoveAllModels(_owner.SafeHandle));
			}

			public object[] GetModelIds()
			{
				// The query runs in two steps. The first call passes a null array of length 0, and
				// its checked result is taken as the number of ids. An array of that size is then
				// filled by the second call.
				int count = NResult.Check(SERecGetModelIdsN(_owner.SafeHandle, IntPtr.Zero, 0));
				using (var nativeArray = new ObjectArray(count))
				{
					// The count returned by this second call, not by the first, decides how many
					// entries ToArray converts.
					count = NResult.Check(
						SERecGetModelIdsN(_owner.SafeHandle, nativeArray.Ptr, nativeArray.Length));
					return nativeArray.ToArray(count);
				}
			}

			/// <summary>
			/// Recognizes all added models in the image.
			/// </summary>
			public bool Recognize(NImage image)
			{
				// Returns only whether recognition succeeded. Further details are read through
				// RecognitionDetails, which queries the same engine handle.
				if (image == null) throw new ArgumentNullException("image");

				bool isRecognized;
				NResult.Check(SERecRecognizeImageEx(_owner.SafeHandle, image.SafeHandle, out isRecognized));
				return isRecognized;
			}

			/// <summary>
			/// Sets the size and both resolutions in one native call. It is the only way this class
			/// sets the resolution values, because their properties below have getters only.
			/// </summary>
			public void SetTrackingImageSize(Size size, float horizontalResolution, float verticalResolution, bool resolutionIsAspectRatio)
			{
				NResult.Check(SERecSetTrackingImageSizeEx(_owner.SafeHandle, ref size, horizontalResolution, verticalResolution, resolutionIsAspectRatio));
			}

			#endregion

			#region Public properties

			/// <summary>
			/// Getter and setter go straight to dedicated native calls, not to the named property
			/// store the settings below use.
			/// </summary>
			public Size TrackingImageSize
			{
				get
				{
					Size value;
					NResult.Check(SERecGetTrackingImageSize(_owner.SafeHandle, out value));
					return value;
				}
				set { NResult.Check(SERecSetTrackingImageSize(_owner.SafeHandle, ref value)); }
			}

			public float TrackingImageVerticalResolution
			{
				get
				{
					float value;
					NResult.Check(SERecGetTrackingImageVerticalResolution(_owner.SafeHandle, out value));
					return value;
				}
			}

			public float TrackingImageHorizontalResolution
			{
				get
				{
					float value;
					NResult.Check(SERecGetTrackingImageHorizontalResolution(_owner.SafeHandle, out value));
					return value;
				}
			}

			public bool TrackingImageResolutionIsAspectRatio
			{
				get
				{
					bool value;
					NResult.Check(SERecGetTrackingImageResolutionIsAspectRatio(_owner.SafeHandle, out value));
					return value;
				}
			}

			public RecognitionDetailsCollection RecognitionDetails
			{
				get { return _recognitionDetails; }
			}

			/// <summary>
			/// Most recognition settings are stored on the engine under Rec-prefixed keys;
			/// UseTracking is the exception and uses its own name.
			/// </summary>
			public bool UseTracking
			{
				get { return _owner.GetProperty<bool>("UseTracking"); }
				set { _owner.SetProperty<bool>("UseTracking", value); }
			}

			public SERecSpeed Speed
			{
				get { return _owner.GetProperty<SERecSpeed>("RecSpeed"); }
				set { _owner.SetProperty<SERecSpeed>("RecSpeed", value); }
			}

			public SERecTransformType TransformType
			{
				get { return _owner.GetProperty<SERecTransformType>("RecTransformType"); }
				set { _owner.SetProperty<SERecTransformType>("RecTransformType", value); }
			}

			public double Threshold
			{
				get { return _owner.GetProperty<double>("RecThreshold"); }
				set { _owner.SetProperty<double>("RecThreshold", value); }
			}

			public SEFeatureType FeatureType
			{
				get { return _owner.GetProperty<SEFeatureType>("RecFeatureType"); }
				set { _owner.SetProperty<SEFeatureType>("RecFeatureType", value); }
			}

			public int ShapeScalingLevel
			{
				get { return _owner.GetProperty<int>("RecShapeScalingLevel"); }
				set { _owner.SetProperty<int>("RecShapeScalingLevel", value); }
			}

			public double ImageRescaleFactor
			{
				get { return _owner.GetProperty<double>("RecImageRescaleFactor"); }
				set { _owner.SetProperty<double>("RecImageRescaleFactor", value); }
			}

			public int TrackingRecognitionPeriod
			{
				get { return _owner.GetProperty<int>("RecTrackingRecognitionPeriod"); }
				set { _owner.SetProperty<int>("RecTrackingRecognitionPeriod", value); }
			}

			public bool UseColorInformation
			{
				get { return _owner.GetProperty<bool>("RecUseColorInformation"); }
				set { _owner.SetProperty<bool>("RecUseColorInformation", value); }
			}

			#endregion
		}

		/// <summary>
		/// Groups foreground separation: background frames are accumulated, images are split into
		/// mask, background and segmented outputs, and object and holder models are loaded, saved
		/// or reset, all on the engine's handle.
		/// </summary>
		public sealed class SESeparation : NObjectPartBase
		{
			#region Constants

			public const ushort ParameterUseAdaptiveAlg = 50000;

			#endregion

			#region Static native methods

			/// <summary>
			/// Each output image or buffer arrives as an HNObject handle, which the public methods
			/// below wrap.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SESepAccumulateBackgroundEx")]
			private static extern int SESepAccumulateBackgroundEx(HNObject hEngine, HNObject hImage,
				out HNObject hBackground, out bool needMoreFrames);
			[DllImport("SentiSight", EntryPoint = "SESepSeparateEx")]
			private static extern int SESepSeparateEx(HNObject hEngine, HNObject hImage, out HNObject hMask, out HNObject hBackground,
				out HNObject hSegmented, out bool isForeground);
			/// <summary>
			/// Model transfers come in two forms: N takes an NBuffer handle, and Ex takes a byte
			/// array with an explicit length.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SESepGetObjectModelSizeEx")]
			private static extern int SESepGetObjectModelSizeEx(HNObject hEngine, uint flags, out UIntPtr size);
			[DllImport("SentiSight", EntryPoint = "SESepLoadObjectModelFromMemoryN")]
			private static extern int SESepLoadObjectModelFromMemoryN(HNObject hEngine, HNObject hBuffer, uint flags, out UIntPtr size);
			[DllImport("SentiSight", EntryPoint = "SESepLoadObjectModelFromMemoryEx")]
			private static extern int SESepLoadObjectModelFromMemoryEx(HNObject hEngine, byte[] buffer, UIntPtr bufferSize, uint flags,
				out UIntPtr size);
			/// <summary>
			/// DstN writes into an existing buffer, while the plain N form returns a newly created
			/// buffer handle.
			/// </summary>
			[DllImport("SentiSight", EntryPoint = "SESepSaveObjectModelToMemoryDstN")]
			private static extern int SESepSaveObjectModelToMemoryDstN(HNObject hEngine, HNObject hBuffer, uint flags, out UIntPtr size);
			[DllImport("SentiSight", EntryPoint = "SESepSaveObjectModelToMemoryN")]
			private static extern int SESepSaveObjectModelToMemoryN(HNObject hEngine, uint flags, out HNObject hBuffer);
			[DllImport("SentiSight", EntryPoint = "SESepLoadHolderModelFromMemoryN")]
			private static extern int SESepLoadHolderModelFromMemoryN(HNObject hEngine, HNObject hBuffer, uint flags, out UIntPtr size);
			[DllImport("SentiSight", EntryPoint = "SESepLoadHolderModelFromMemoryEx")]
			private static extern int SESepLoadHolderModelFromMemoryEx(HNObject hEngine, byte[] buffer, UIntPtr bufferSize, uint flags,
				out UIntPtr size);
			[DllImport("SentiSight", EntryPoint = "SESepResetObjectModel")]
			private static extern int SESepResetObjectModel(HNObject hEngine);
			[DllImport("SentiSight", EntryPoint = "SESepResetHolderModel")]
			private static extern int SESepResetHolderModel(HNObject hEngine);
			[DllImport("SentiSight", EntryPoint = "SESepResetBackgroundModel")]
			private static extern int SESepResetBackgroundModel(HNObject hEngine);
			[DllImport("SentiSight", EntryPoint = "SESepGetImageSize")]
			private static extern int SESepGetImageSize(HNObject hEngine, out Size value);
			[DllImport("SentiSight", EntryPoint = "SESepSetImageSize")]
			private static extern int SESepSetImageSize(HNObject hEngine, [In] ref Size value);

			#endregion

			#region Constructors

			internal SESeparation(SEEngine owner)
				: base(owner)
			{
			}

			#endregion

			#region Public methods

			// SESepAccumulateBackgroundEx
			public bool AccumulateBackground(NImage image, out NImage background)
			{
				// The image is validated before the native call. The background handle is wrapped
				// only after the call's result has been checked.
				if (image == null)
					throw new ArgumentNullException("image");

				HNObject hBackground;
				bool needMoreFrames;
				NResult.Check(SESepAccumulateBackgroundEx(_owner.SafeHandle, image.SafeHandle, out hBackground, out needMoreFrames));
				try
				{
					// The handle is set to null right after wrapping, so the catch block disposes
					// it only when wrapping itself failed.
					background = NObject.FromHandle<NImage>(hBackground, true);
					hBackground = null;
					return needMoreFrames;
				}
				catch
				{
					if (hBackground != null) hBackground.Dispose();
					throw;
				}
			}

			public int GetObjectModelSize()
			{
				// Flags default to 0 in this overload and in the other parameterless overloads
				// below.
				return GetObjectModelSize(0);
			}

			public int GetObjectModelSize(uint flags)
			{
				UIntPtr size;
				NResult.Check(SESepGetObjectModelSizeEx(_owner.SafeHandle, flags, out size));
				return (int)(uint)size;
			}

			public bool Separate(NImage image, out NImage mask, out NImage background, out NImage segmented)
			{
				if (image == null)
					throw new ArgumentNullException("image");

				HNObject hMask, hBackground, hSegmented;
				bool isForeground;
				// One native call returns all three output handles together with the isForeground
				// flag that the method returns.
				NResult.Check(SESepSeparateEx(_owner.SafeHandle, image.SafeHandle, out hMask, out hBackground, out hSegmented, out isForeground));
				try
				{
					// Each handle is set to null as soon as its wrapper is made. If a later wrap
					// fails, the catch block disposes only the handles not yet wrapped and leaves
					// the earlier ones to their wrappers.
					mask = NObject.FromHandle<NImage>(hMask, true);
					hMask = null;
					background = NObject.FromHandle<NImage>(hBackground, true);
					hBackground = null;
					segmented = NObject.FromHandle<NImage>(hSegmented, true);
					hSegmented = null;
					return isForeground;
				}
				catch
				{
					if (hMask != null) hMask.Dispose();
					if (hBackground != null) hBackground.Dispose();
					if (hSegmented != null) hSegmented.Dispose();
					throw;
				}
			}

			public void LoadObjectModel(byte[] buffer)
			{
				// A null buffer is passed with a size of 0 rather than being rejected here. Flags
				// are 0, and the consumed size reported by the native call is discarded.
				UIntPtr size;
				NResult.Check(SESepLoadObjectModelFromMemoryEx(_owner.SafeHandle, buffer,
					new UIntPtr((uint)(buffer == null ? 0 : buffer.Length)), 0, out size));
			}

			public int LoadObjectModel(NBuffer buffer)
			{
				return LoadObjectModel(buffer, 0);
			}

			public int LoadObjectModel(NBuffer buffer, uint flags)
			{
				if (buffer == null) throw new ArgumentNullException("buffer");

				UIntPtr size;
				NResult.Check(SESepLoadObjectModelFromMemoryN(_owner.SafeHandle, buffer.SafeHandle, flags, out size));
				// The checked conversion makes a size above int.MaxValue, for example
				// 3,000,000,000, raise OverflowException instead of returning a negative number.
				return checked((int)(uint)size);
			}

			public int SaveObjectModel(NBuffer buffer)
			{
				return SaveObjectModel(buffer, 0);
			}

			public int SaveObjectModel(NBuffer buffer, uint flags)
			{
				if (buffer == null) throw new ArgumentNullException("buffer");

				UIntPtr size;
				// Writes into the caller's buffer and returns the size the native call reports.
				NResult.Check(SESepSaveObjectModelToMemoryDstN(_owner.SafeHandle, buffer.SafeHandle, flags, out size));
				return checked((int)(uint)size);
			}

			public NBuffer SaveObjectModel()
			{
				return SaveObjectModel(0);
			}

			public NBuffer SaveObjectModel(uint flags)
			{
				// The native side allocates the buffer, and this method returns it wrapped. If
				// wrapping fails, the handle is disposed and the exception is rethrown.
				HNObject hBuffer;
				NResult.Check(SESepSaveObjectModelToMemoryN(_owner.SafeHandle, flags, out hBuffer));
				try
				{
					return NObject.FromHandle<NBuffer>(hBuffer);
				}
				catch
				{
					hBuffer.Dispose();
					throw;
				}
			}

			public void LoadHolderModel(byte[] buffer)
			{
				UIntPtr size;
				// Handles a null buffer the same way as the byte[] LoadObjectModel, here for the
				// holder model.
				NResult.Check(SESepLoadHolderModelFromMemoryEx(_owner.SafeHandle, buffer, new UIntPtr(buffer == null ? 0 : (uint)buffer.Length), 0, out size));
			}

			public int LoadHolderModel(NBuffer buffer)
			{
				return LoadHolderModel(buffer, 0);
			}

			public int LoadHolderModel(NBuffer buffer, uint flags)
			{
				if (buffer == null) throw new ArgumentNullException("buffer");
				
				UIntPtr size;
				NResult.Check(SESepLoadHolderModelFromMemoryN(_owner.SafeHandle, buffer.SafeHandle, flags, out size));
				// Uses the same checked size conversion as LoadObjectModel(NBuffer, uint).
				return checked((int)(uint)size);
			}

			public void ResetHolderModel()
			{
				// Each reset method targets one kind of model through its own native call.
				NResult.Check(SESepResetHolderModel(_owner.SafeHandle));
			}

			public void ResetBackgroundModel()
			{
				NResult.Check(SESepResetBackgroundModel(_owner.SafeHandle));
			}

			public void ResetObjectModel()
			{
				NResult.Check(SESepResetObjectModel(_owner.SafeHandle));
			}

			#endregion

			#region Public properties

			/// <summary>
			/// ImageSize uses dedicated native getter and setter calls instead of the named
			/// property store that UseAdaptiveAlg uses.
			/// </summary>
			public Size ImageSize
			{
				get
				{
					Size value;
					NResult.Check(SESepGetImageSize(_owner.SafeHandle, out value));
					return value;
				}
				set { NResult.Check(SESepSetImageSize(_owner.SafeHandle, ref value)); }
			}

			public bool UseAdaptiveAlg
			{
				// Stored under "AdaptingSep", a key that differs from the property name.
				get { return _owner.GetProperty<bool>("AdaptingSep"); }
				set { _owner.SetProperty<bool>("AdaptingSep", value); }
			}

			#endregion
		}

		#endregion

		#region Constants

		/// <summary>
		/// Engine-level parameter id. The NumberOfThreads property below uses the name "NumThreads"
		/// instead of this id.
		/// </summary>
		public const ushort ParameterNumberOfThreads = 50206;

		#endregion

		#region Static native methods

		// SEStatus
		[DllImport("SentiSight", EntryPoint = "SEStatusTypeOf")]
		private static extern int SEStatusTypeOf(out HNObject hValue);
		// SEFeatureType
		[DllImport("SentiSight", EntryPoint = "SEFeatureTypeTypeOf")]
		private static extern int SEFeatureTypeTypeOf(out HNObject hValue);
		// SELrnMode
		[DllImport("SentiSight", EntryPoint = "SELrnModeTypeOf")]
		private static extern int SELrnModeTypeOf(out HNObject hValue);
		// SERecSpeed
		[DllImport("SentiSight", EntryPoint = "SERecSpeedTypeOf")]
		private static extern int SERecSpeedTypeOf(out HNObject hValue);
		// SEEngine
		[DllImport("SentiSight", EntryPoint = "SEEngineTypeOf")]
		private static extern int SEEngineTypeOf(out HNObject hValue);
		/// <summary>
		/// SECreate yields a new engine handle, and SECreateModelEx yields a new model handle from
		/// an existing engine.
		/// </summary>
		[DllImport("SentiSight", EntryPoint = "SECreate")]
		private static extern int SECreate(out HNObject handle);
		[DllImport("SentiSight", EntryPoint = "SECreateModelEx")]
		private static extern int SECreateModelEx(HNObject handle, uint flags, out HNObject hModel);

		/// <summary>
		/// Runs before the base constructor, so the public constructor can chain to the private one
		/// with a handle whose result has already been checked.
		/// </summary>
		private static HNObject Create()
		{
			HNObject h;
			NResult.Check(SECreate(out h));
			return h;
		}

		#endregion

		#region Static fields

		/// <summary>
		/// NTypeMap uses this factory to build an SEEngine around a native handle, which is why the
		/// private handle constructor exists.
		/// </summary>
		private static NObject.FromHandlePlain _fromHandle = (h) => new SEEngine(h);

		#endregion

		#region Static constructor

		static SEEngine()
		{
			// Each native type function is registered against its managed type. Because a static
			// constructor runs before the first instance or static member is used, this mapping is
			// in place before any engine or NativeType property is reached. The engine entry also
			// receives the factory and the types SERecognitionDetails, SEModel and NGeometry.
			NTypeMap.Add(SEStatusTypeOf, typeof(SEStatus));
			NTypeMap.Add(SEFeatureTypeTypeOf, typeof(SEFeatureType));
			NTypeMap.Add(SELrnModeTypeOf, typeof(SELrnMode));
			NTypeMap.Add(SERecSpeedTypeOf, typeof(SERecSpeed));
			NTypeMap.Add(SEEngineTypeOf, typeof(SEEngine), _fromHandle,
				typeof(SERecognitionDetails), typeof(SEModel), typeof(NGeometry));
		}

		#endregion

		#region Public static properties

		// SEStatus
		public static NType SEStatusNativeType
		{
			// Each of these properties returns the NType for one native type function, looked up
			// through GetObject.
			get { return GetObject<NType>(SEStatusTypeOf, true); }
		}
		// SEFeatureType
		public static NType SEFeatureTypeNativeType
		{
			get { return GetObject<NType>(SEFeatureTypeTypeOf, true); }
		}
		// SELrnMode
		public static NType SELrnModeNativeType
		{
			get { return GetObject<NType>(SELrnModeTypeOf, true); }
		}
		// SERecSpeed
		public static NType SERecSpeedNativeType
		{
			get { return GetObject<NType>(SERecSpeedTypeOf, true); }
		}
		// SEEngine
		public static NType NativeType
		{
			get { return GetObject<NType>(SEEngineTypeOf, true); }
		}

		#endregion

		#region Fields and properties

		/// <summary>
		/// The parts are readonly and set once in the constructor, so each property returns the
		/// same part object for the life of this engine.
		/// </summary>
		private readonly SELearning _learning;
		public SELearning Learning
		{
			get { return _learning; }
		}

		private readonly SERecognition _recognition;
		public SERecognition Recognition
		{
			get { return _recognition; }
		}

		private readonly SESeparation _separation;
		public SESeparation Separation
		{
			get { return _separation; }
		}

		#endregion


		#region Constructors

		private SEEngine(HNObject handle)
			: base(handle)
		{
			// All three parts take this engine as owner and are created after the base constructor
			// has received the handle.
			_learning = new SELearning(this);
			_recognition = new SERecognition(this);
			_separation = new SESeparation(this);
		}

		/// <summary>
		/// Creates a new native engine. Engines wrapped around existing handles go through
		/// _fromHandle instead.
		/// </summary>
		public SEEngine()
			: this(Create())
		{
		}

		#endregion

		#region Public methods

		public SEModel CreateModel()
		{
			// Defaults flags to 0.
			return CreateModel(0);
		}

		public SEModel CreateModel(uint flags)
		{
			HNObject hModel;
			// The model handle is created on this engine. If wrapping it in an SEModel fails, the
			// handle is disposed before the exception is rethrown.
			NResult.Check(SECreateModelEx(SafeHandle, flags, out hModel));
			try
			{
				return NObject.FromHandle<SEModel>(hModel);
			}
			catch
			{
				hModel.Dispose();
				throw;
			}
		}

		#endregion

		#region Public properties

		public int NumberOfThreads
		{
			// Read and written through the engine's named property store under "NumThreads".
			get { return GetProperty<int>("NumThreads"); }
			set { SetProperty<int>("NumThreads", value); }
		}

		#endregion
	}
}
