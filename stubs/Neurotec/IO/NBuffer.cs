// Stand-in: a native block of bytes, owned or laid over memory that the caller owns.
using System;
using System.Runtime.InteropServices;
using Neurotec.Interop;

namespace Neurotec.IO
{
	public sealed class NBuffer : NObject
	{
		internal NBuffer(HNObject handle)
			: base(handle)
		{
		}

		/// <summary>
		/// With ownsPtr the buffer frees the memory (taken from the C heap) when released.
		/// </summary>
		public NBuffer(IntPtr ptr, long size, bool ownsPtr)
			: base(Create(ptr, size, ownsPtr))
		{
		}

		private static HNObject Create(IntPtr ptr, long size, bool ownsPtr)
		{
			if (size < 0) throw new ArgumentOutOfRangeException("size");
			HNObject handle;
			NResult.Check(NativeCore.NBufferCreateFromMemory(ptr, new UIntPtr((ulong)size), ownsPtr, out handle));
			return handle;
		}

		internal IntPtr Ptr
		{
			get
			{
				IntPtr ptr;
				UIntPtr size;
				NResult.Check(NativeCore.NBufferGet(SafeHandle, out ptr, out size));
				return ptr;
			}
		}

		internal long Size
		{
			get
			{
				IntPtr ptr;
				UIntPtr size;
				NResult.Check(NativeCore.NBufferGet(SafeHandle, out ptr, out size));
				return (long)size.ToUInt64();
			}
		}

		public byte[] ToArray()
		{
			byte[] result = new byte[Size];
			if (result.Length > 0) Marshal.Copy(Ptr, result, 0, result.Length);
			return result;
		}
	}
}
