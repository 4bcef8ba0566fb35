/*
 * Exposes one native recognition result: its score, tracking flag, model and object ids, transform
 * type, matched shape and 3×3 transform matrices between model and image coordinates. The static
 * constructor registers both SERecTransformType and this class with NTypeMap, and instances are
 * built from native handles through the internal constructor or that factory. Each transform
 * getter allocates a fresh double[3,3] that the native call fills, so each caller gets its own
 * array. The overloads that take a SERecTransformType pass it on to the native Ex functions. Every
 * native status code goes through NResult.Check.
 */
using System;
using System.Runtime.InteropServices;
using Neurotec.Interop;

namespace Neurotec.SentiSight
{
	public sealed class SERecognitionDetails : NObject
	{
		#region Static constructor

		static SERecognitionDetails()
		{
			// The enum is registered only with its native type and no factory, while the class
			// below also gets a factory that turns handles into SERecognitionDetails.
			NTypeMap.Add(new NObject.GetObjectPlain(SERecTransformTypeTypeOf), typeof(SERecTransformType), new Type[0]);
			NTypeMap.Add(new NObject.GetObjectPlain(SERecognitionDetailsTypeOf),
			typeof(SERecognitionDetails),
			new NObject.FromHandlePlain(h => new SERecognitionDetails(h)),
			new Type[0]);
		}

		#endregion

		#region Constructors

		internal SERecognitionDetails(HNObject handle) : base(handle)
		{}

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecTransformTypeTypeOf(
			[Out] out HNObject hValue);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecognitionDetailsTypeOf(
			[Out] out HNObject hValue);

		#endregion

		#region Public static properties

		public static NType SERecTransformTypeNativeType
		{
			get
			{
				return NObject.GetObject<NType>(new NObject.GetObjectPlain(SERecTransformTypeTypeOf), true);
			}
		}

		public static NType NativeType
		{
			get
			{
				return NObject.GetObject<NType>(new NObject.GetObjectPlain(SERecognitionDetailsTypeOf), true);
			}
		}

		#endregion

		#region Public methods

		public double[,] GetModelToImageTransform()
		{
			// A rectangular double[,] is blittable and stores its nine values row by row, so the
			// native call writes directly into this array.
			double[,] transMat = new double[3, 3];
			NResult.Check(SERecDetailsGetModelToImageTransform(SafeHandle, transMat));
			return transMat;
		}

		#endregion

		#region Public methods

		public double[,] GetImageToModelTransform()
		{
			double[,] transMat = new double[3, 3];
			NResult.Check(SERecDetailsGetImageToModelTransform(SafeHandle, transMat));
			return transMat;
		}

		#endregion

		#region Public methods

		/// <summary>
		/// On success the returned SEShape owns the handle; if wrapping throws, the handle is
		/// disposed before the exception is rethrown so it does not leak.
		/// </summary>
		public SEShape GetShape(SERecTransformType transformType)
		{
			HNObject handle;
			NResult.Check(SERecDetailsGetShapeEx(SafeHandle, transformType, out handle));
			try
			{
				return NObject.FromHandle<SEShape>(handle);
			}
			catch
			{
				handle.Dispose();
				throw;
			}
		}

		#endregion

		#region Public methods

		public double[,] GetModelToImageTransform(SERecTransformType transformType)
		{
			double[,] transMat = new double[3, 3];
			// Same fill-in-place pattern as the parameterless overload, with transformType
			// forwarded to the native Ex function.
			NResult.Check(SERecDetailsGetModelToImageTransformEx(SafeHandle, transformType, transMat));
			return transMat;
		}

		#endregion

		#region Public methods

		public double[,] GetImageToModelTransform(SERecTransformType transformType)
		{
			double[,] transMat = new double[3, 3];
			NResult.Check(SERecDetailsGetImageToModelTransformEx(SafeHandle, transformType, transMat));
			return transMat;
		}

		#endregion

		#region Public properties

		/// <summary>
		/// The score is fetched from native code on each read.
		/// </summary>
		public double Score
		{
			get
			{
				double score;
				NResult.Check(SERecDetailsGetScore(SafeHandle, out score));
				return score;
			}
		}

		#endregion

		#region Public properties

		public bool IsTracked
		{
			get
			{
				bool value;
				NResult.Check(SERecDetailsIsTracked(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Converts the native NValue id into a plain managed object; the using block disposes the
		/// NValue wrapper before the caller receives the result.
		/// </summary>
		public object ModelId
		{
			get
			{
				HNObject hModelId;
				NResult.Check(SERecDetailsGetModelIdN(SafeHandle, out hModelId));
				try
				{
					using (NValue modelId = NObject.FromHandle<NValue>(hModelId))
					{
						// After FromHandle succeeds the NValue owns the handle, so clearing the
						// local keeps the catch block from disposing it a second time if ToObject
						// throws.
						hModelId = null;
						return NValue.ToObject(modelId);
					}
				}
				catch
				{
					// Reached only when wrapping failed before ownership moved.
					if (hModelId != null)
						hModelId.Dispose();
					throw;
				}
			}
		}

		#endregion

		#region Public properties

		public int ObjectId
		{
			get
			{
				int objectId;
				NResult.Check(SERecDetailsGetObjectId(SafeHandle, out objectId));
				return objectId;
			}
		}

		#endregion

		#region Public properties

		public SERecTransformType TransformType
		{
			get
			{
				SERecTransformType transformType;
				NResult.Check(SERecDetailsGetTransformType(SafeHandle, out transformType));
				return transformType;
			}
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Unlike GetShape, this goes through GetObject with the native getter delegate rather than
		/// wrapping a handle directly with FromHandle.
		/// </summary>
		public SEShape Shape
		{
			get
			{
				return GetObject<SEShape>(new NObject.GetObjectWithHandle(SERecDetailsGetShape), true);
			}
		}

		#endregion

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetScore(
			HNObject hRecognitionDetails, // HNObject
			out double score
		);

		/// <summary>
		/// The bool result uses default marshaling as a 4-byte BOOL.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsIsTracked(
			HNObject hRecognitionDetails, // HNObject
			out bool value
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetModelIdN(
			HNObject hRecognitionDetails, // HNObject
			out HNObject hModelId
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetObjectId(
			HNObject hRecognitionDetails, // HNObject
			out int objectId
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetTransformType(
			HNObject hRecognitionDetails, // HNObject
			out SERecTransformType transformType
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetShape(
			HNObject hRecognitionDetails, // HNObject
			out HNObject hShape
		);

		/// <summary>
		/// There is no size argument, so the array passed in must already hold 3×3 doubles for the
		/// native side to fill.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetModelToImageTransform(
			HNObject hRecognitionDetails, // HNObject
			[Out] double[,] transMat
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetImageToModelTransform(
			HNObject hRecognitionDetails, // HNObject
			[Out] double[,] transMat
		);

		/// <summary>
		/// The shape handle returned here is owned by the caller, which is why GetShape disposes it
		/// when wrapping fails.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetShapeEx(
			HNObject hRecognitionDetails, // HNObject
			SERecTransformType transformType,
			out HNObject hShape
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetModelToImageTransformEx(
			HNObject hRecognitionDetails, // HNObject
			SERecTransformType transformType,
			[Out] double[,] transMat
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SERecDetailsGetImageToModelTransformEx(
			HNObject hRecognitionDetails, // HNObject
			SERecTransformType transformType,
			[Out] double[,] transMat
		);
	}
}
