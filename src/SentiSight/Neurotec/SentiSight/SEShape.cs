/*
 * Wraps a native shape made of 2D points. The public constructor creates the native object through
 * SEShapeCreate and hands the handle to the private constructor, which also builds the Points
 * collection; the type map factory uses that same private constructor for shapes returned by
 * native calls. Points maps StructCollection operations onto native point functions, while Rotate,
 * Translate, Scale and the Heading setter change the native shape in place. Center, Heading,
 * IsValid and TestPoint query the native object on each call and pass status codes to
 * NResult.Check.
 */
using System;
using System.Runtime.InteropServices;
using Neurotec.Collections.ObjectModel;
using Neurotec.Drawing;
using Neurotec.Interop;

namespace Neurotec.SentiSight
{
	public sealed class SEShape : NObject, ICloneable
	{
		#region Nested classes

		/// <summary>
		/// Each override forwards the owner's handle and arguments to one native point function and
		/// returns the raw status code to the base class instead of checking it here.
		/// </summary>
		public sealed class PointCollection : StructCollection<PointD>
		{
			#region Constructors

			internal PointCollection(SEShape owner)
				: base(owner)
			{
			}

			#endregion

			protected override int GetNative(HNObject handle, int index, out PointD value)
			{
				return SEShapeGetPoint(handle, index, out value);
			}

			/// <summary>
			/// A bulk read comes back as a native pointer plus a count; SupportsGetAllOut below
			/// makes the base class use this path.
			/// </summary>
			protected override int GetAllOutNative(HNObject handle, out IntPtr arValues, out int valueCount)
			{
				return SEShapeGetPoints(handle, out arValues, out valueCount);
			}

			protected override int SetNative(HNObject handle, int index, ref PointD value)
			{
				return SEShapeSetPointEx(handle, index, ref value);
			}

			/// <summary>
			/// The native call reports the index at which the point was stored.
			/// </summary>
			protected override int AddWithOutIndexNative(HNObject handle, ref PointD value, out int index)
			{
				return SEShapeAddPoint(handle, ref value, out index);
			}

			protected override int InsertNative(HNObject handle, int index, ref PointD value)
			{
				return SEShapeInsertPointEx(handle, index, ref value);
			}

			protected override int GetCountNative(HNObject handle, out int value)
			{
				return SEShapeGetPointCount(handle, out value);
			}

			/// <summary>
			/// Capacity has no native counterpart, so reading or setting it through the collection
			/// throws NotSupportedException.
			/// </summary>
			protected override int GetCapacityNative(HNObject handle, out int value)
			{
				throw new NotSupportedException();
			}

			protected override int SetCapacityNative(HNObject handle, int value)
			{
				throw new NotSupportedException();
			}

			protected override int RemoveAtNative(HNObject handle, int index)
			{
				return SEShapeRemovePointAt(handle, index);
			}

			protected override int ClearNative(HNObject handle)
			{
				return SEShapeClearPoints(handle);
			}

			/// <summary>
			/// These flags tell the base class which optional paths exist: plain GetAll is off,
			/// while the pointer-returning bulk read and add-with-index are on.
			/// </summary>
			protected override bool SupportsGetAll
			{
				get
				{
					return false;
				}
			}

			protected override bool SupportsGetAllOut
			{
				get
				{
					return true;
				}
			}

			protected override bool SupportsAddWithOutIndex
			{
				get
				{
					return true;
				}
			}

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeGetPointCount(
				HNObject hShape,
				out int count
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeGetPoint(
				HNObject hShape,
				int index,
				out PointD point
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeGetPoints(
				HNObject hShape,
				out IntPtr arPoints,
				out int valueCount
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeSetPointEx(
				HNObject hShape,
				int index,
				[In] ref PointD point
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeAddPoint(
				HNObject hShape,
				[In] ref PointD point,
				out int index
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeInsertPointEx(
				HNObject hShape,
				int index,
				[In] ref PointD point
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeRemovePointAt(
				HNObject hShape,
				int index
			);

			[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
			private static extern int SEShapeClearPoints(
				HNObject hShape
			);
		}

		#endregion

		#region Private fields

		/// <summary>
		/// Built once per wrapper in the constructor, so Points returns this same instance, bound
		/// to this shape, on every access.
		/// </summary>
		private readonly PointCollection _points;

		#endregion

		static SEShape()
		{
			// Registered with a factory and no associated types, so native shape handles returned
			// elsewhere become SEShape through the private constructor.
			NTypeMap.Add(new NObject.GetObjectPlain(SEShapeTypeOf),
			typeof(SEShape),
			new NObject.FromHandlePlain(h => new SEShape(h)),
			new Type[0]);
		}

		#region Constructors

		private SEShape(HNObject handle)
			: base(handle)
		{
			// This runs after base(handle), so the owner passed to the collection already holds
			// its handle.
			_points = new PointCollection(this);
		}

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeTypeOf(
			[Out] out HNObject hValue);

		public static NType NativeType
		{
			get
			{
				return NObject.GetObject<NType>(new NObject.GetObjectPlain(SEShapeTypeOf), true);
			}
		}

		#endregion

		#region Private static methods

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeCreate(
			[Out] out HNObject hShape
		);

		/// <summary>
		/// The creation status goes through NResult.Check before the handle is handed to the
		/// wrapping constructor.
		/// </summary>
		private static HNObject Create()
		{
			HNObject handle;
			NResult.Check(SEShapeCreate(out handle));
			return handle;
		}

		#endregion

		#region Public methods

		/// <summary>
		/// The parameter point is already a copy, so passing it by ref lets native code read it
		/// without touching the caller's variable; the method returns whatever the native test
		/// writes to distance.
		/// </summary>
		public double TestPoint(PointD point, bool measureDistance)
		{
			double distance;
			NResult.Check(SEShapeTestPoint(SafeHandle, ref point, measureDistance, out distance));
			return distance;
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Shorthand for the two-argument overload with measureDistance set to true.
		/// </summary>
		public double TestPoint(PointD point)
		{
			return TestPoint(point, true);
		}

		#endregion

		#region Public methods

		/// <summary>
		/// The angle is passed unchanged to native code, which rotates the shape in place.
		/// </summary>
		public void Rotate(Double angle)
		{
			NResult.Check(SEShapeRotate(SafeHandle, angle));
		}

		#endregion

		#region Public methods

		/// <summary>
		/// The offset is sent by reference as a PointD, and the native shape is shifted in place.
		/// </summary>
		public void Translate(PointD distance)
		{
			NResult.Check(SEShapeTranslate(SafeHandle, ref distance));
		}

		#endregion

		#region Public methods

		/// <summary>
		/// The factor is passed unchanged to native code, which rescales the shape in place.
		/// </summary>
		public void Scale(Double scale)
		{
			NResult.Check(SEShapeScale(SafeHandle, scale));
		}

		#endregion

		#region Public constructors

		/// <summary>
		/// Chains to this(Create()), so the native shape exists before the base constructor and
		/// _points are set up.
		/// </summary>
		public SEShape()
			: this(Create())
		{
		}

		#endregion

		#region Public properties

		public bool IsValid
		{
			get
			{
				bool value;
				NResult.Check(SEShapeIsValid(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		#region Public properties

		public bool IsLocked
		{
			get
			{
				bool value;
				NResult.Check(SEShapeIsLocked(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		#region Public properties

		/// <summary>
		/// The setter writes straight to the native shape, and each get reads it back from native
		/// code rather than from a stored field.
		/// </summary>
		public Double Heading
		{
			get
			{
				Double value;
				NResult.Check(SEShapeGetHeading(SafeHandle, out value));
				return value;
			}
			set
			{
				NResult.Check(SEShapeSetHeading(SafeHandle, value));
			}
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Center has no setter; to move the shape, use Translate.
		/// </summary>
		public PointD Center
		{
			get
			{
				PointD value;
				NResult.Check(SEShapeGetCenter(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		#region Public properties

		public PointCollection Points { get { return _points; } }

		#endregion

		/// <summary>
		/// The bool is marshaled by default as a 4-byte Win32 BOOL, and the same applies to the
		/// other bool parameters below.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeIsValid(
			HNObject hShape,
			out bool value
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeIsLocked(
			HNObject hShape,
			out bool value
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeGetHeading(
			HNObject hShape,
			out Double heading
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeSetHeading(
			HNObject hShape,
			Double heading
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeGetCenter(
			HNObject hShape,
			out PointD center
		);

		/// <summary>
		/// measureDistance is also a bool, so it goes over as a 4-byte BOOL.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeTestPoint(
			HNObject hShape,
			[In] ref PointD point,
			bool measureDistance,
			out double distance
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeRotate(
			HNObject hShape,
			double angle
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeTranslate(
			HNObject hShape,
			[In] ref PointD distance
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEShapeScale(
			HNObject hShape,
			double scale
		);
	}
}
