/*
 * Wraps a native model object behind a handle. The static constructor registers the native type
 * with NTypeMap so native handles come back as SEModel, and each member forwards SafeHandle to one
 * native function and passes its status code to NResult.Check. A model can be filled from a byte
 * array or an NBuffer, written out with Save, cleared, and queried for per-reference quality and
 * for its empty, locked and generalized flags. The constructor is private, so instances come only
 * from the type map's factory.
 */
using System;
using System.Runtime.InteropServices;
using Neurotec.Interop;
using Neurotec.IO;

namespace Neurotec.SentiSight
{
	public sealed class SEModel : NObject, ICloneable
	{
		#region Static constructor

		/// <summary>
		/// Registers the native type getter, this class, a factory that wraps a handle, and SEShape
		/// as an associated type; it runs once, before SEModel is first used.
		/// </summary>
		static SEModel()
		{
			NTypeMap.Add(new NObject.GetObjectPlain(SEModelTypeOf),
				typeof(SEModel),
				new NObject.FromHandlePlain(h => new SEModel(h)),
				new[] { typeof(SEShape)});
		}

		#endregion

		#region Constructors

		private SEModel(HNObject handle) : base(handle)
		{
		}

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi, CharSet = CharSet.Ansi)]
		private static extern int SEModelTypeOf(
			[Out] out HNObject hValue);

		#endregion

		#region Public static properties

		public static NType NativeType
		{
			get
			{
				return NObject.GetObject<NType>(new NObject.GetObjectPlain(SEModelTypeOf), true);
			}
		}

		#endregion

		#region Public methods

		public void Clear()
		{
			NResult.Check(SEModelClear(SafeHandle));
		}

		#endregion

		#region Public methods

		public void Load(byte[] buffer)
		{
			UIntPtr size;
			// A null array is sent with size 0 instead of throwing, and the byte count that the
			// native side reports consuming is discarded.
			NResult.Check(SEModelLoadFromMemoryEx(SafeHandle, buffer, new UIntPtr((uint)(buffer == null ? 0 : buffer.Length)), 0, out size));
		}

		public int Load(NBuffer buffer)
		{
			return Load(buffer, 0);
		}

		#endregion

		#region Public methods

		public int Load(NBuffer buffer, uint flags)
		{
			// Unlike the byte-array overload, a null NBuffer is rejected here, because its
			// SafeHandle is needed for the native call.
			if (buffer == null)
				throw new ArgumentNullException("buffer");
			UIntPtr size;
			NResult.Check(SEModelLoadFromMemoryN(SafeHandle, buffer.SafeHandle, flags, out size));
			// Returns the consumed byte count; the checked conversion throws OverflowException
			// when it exceeds int.MaxValue, for example 3000000000 > 2147483647.
			return checked((int)(uint)size);
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Saves the model into a new buffer that the caller owns; Load reads it back.
		/// </summary>
		public NBuffer Save()
		{
			HNObject hBuffer;
			NResult.Check(SEModelSaveToMemoryN(SafeHandle, 0, out hBuffer));
			return NObject.FromHandle<NBuffer>(hBuffer);
		}

		#endregion

		#region Public methods

		/// <summary>
		/// The quality for the given refId comes back as a single byte, 0 to 255.
		/// </summary>
		public byte GetQuality(uint refId)
		{
			byte quality;
			NResult.Check(SEModelGetQuality(SafeHandle, refId, out quality));
			return quality;
		}

		#endregion

		#region Public properties

		/// <summary>
		/// These flags are read from the native model on every access; nothing is cached in the
		/// wrapper.
		/// </summary>
		public bool IsEmpty
		{
			get
			{
				bool value;
				NResult.Check(SEModelIsEmpty(SafeHandle, out value));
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
				NResult.Check(SEModelIsLocked(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		#region Public properties

		public bool IsGeneralized
		{
			get
			{
				bool value;
				NResult.Check(SEModelIsGeneralized(SafeHandle, out value));
				return value;
			}
		}

		#endregion

		/// <summary>
		/// Without a MarshalAs attribute, bool is marshaled as a 4-byte Win32 BOOL.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelIsEmpty(
			HNObject hModel,
			[Out] out bool value);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelIsLocked(
			HNObject hModel,
			[Out] out bool value);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelIsGeneralized(
			HNObject hModel,
			[Out] out bool value);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelClear(
			HNObject hModel
		);

		/// <summary>
		/// The NBuffer goes over as its raw handle, and the native side reports through size how
		/// much of it was read.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelLoadFromMemoryN(
			HNObject hModel,
			HNObject hBuffer, // HNBuffer
			uint flags,
			out UIntPtr size
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelLoadFromMemoryEx(
			HNObject hModel,
			[In] byte[] buffer,
			UIntPtr bufferSize, // nuint
			uint flags,
			out UIntPtr size
		);

		/// <summary>
		/// The returned handle is wrapped by Save with NObject.FromHandle.
		/// </summary>
		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelSaveToMemoryN(
			HNObject hModel,
			uint flags,
			out HNObject hBuffer // HNBuffer
		);

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi)]
		private static extern int SEModelGetQuality(
			HNObject hModel,
			uint refId,
			out byte value
		);
	}
}
