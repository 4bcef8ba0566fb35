// Stand-in: the entry points of the native object core (stubs/native) that this assembly calls.
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Interop
{
	internal static class NativeCore
	{
		private const string DllName = "SentiSight";

		[DllImport(DllName)]
		internal static extern IntPtr NErrorGetLast();
		[DllImport(DllName)]
		internal static extern void NFree(IntPtr ptr);
		[DllImport(DllName)]
		internal static extern IntPtr NObjectRef(IntPtr handle);
		[DllImport(DllName)]
		internal static extern void NObjectUnref(IntPtr handle);
		[DllImport(DllName)]
		internal static extern int NObjectGetTypeName(HNObject handle, out IntPtr name);
		[DllImport(DllName)]
		internal static extern int NObjectClone(HNObject handle, out HNObject clone);
		[DllImport(DllName)]
		internal static extern int NObjectGetProperty(HNObject handle, string name, out HNObject value);
		[DllImport(DllName)]
		internal static extern int NObjectSetProperty(HNObject handle, string name, HNObject value);
		[DllImport(DllName)]
		internal static extern int NTypeGetName(HNObject handle, out IntPtr name);
		[DllImport(DllName)]
		internal static extern int NTypeTypeOf(out HNObject value);
		[DllImport(DllName)]
		internal static extern int NModuleTypeOf(out HNObject value);
		[DllImport(DllName)]
		internal static extern int NValueTypeOf(out HNObject value);
		[DllImport(DllName)]
		internal static extern int NBufferTypeOf(out HNObject value);
		[DllImport(DllName)]
		internal static extern int NImageTypeOf(out HNObject value);
		[DllImport(DllName)]
		internal static extern int NValueCreate(TypeCode kind, long i, double d, string s, HNObject o, out HNObject value);
		[DllImport(DllName)]
		internal static extern int NValueGet(HNObject handle, out TypeCode kind, out long i, out double d, out IntPtr s, out HNObject o);
		[DllImport(DllName)]
		internal static extern int NBufferCreateFromMemory(IntPtr ptr, UIntPtr size, bool owns, out HNObject buffer);
		[DllImport(DllName)]
		internal static extern int NBufferGet(HNObject handle, out IntPtr ptr, out UIntPtr size);
		[DllImport(DllName)]
		internal static extern int NImageCreate(int format, uint width, uint height, out HNObject image);
		[DllImport(DllName)]
		internal static extern int NImageGetInfo(HNObject handle, out int format, out uint width, out uint height, out UIntPtr stride, out IntPtr data);
		[DllImport(DllName)]
		internal static extern int NImageGetResolution(HNObject handle, out float horzResolution, out float vertResolution, out bool isAspectRatio);
		[DllImport(DllName)]
		internal static extern int NImageSetResolution(HNObject handle, float horzResolution, float vertResolution, bool isAspectRatio);

		internal static string ToString(IntPtr value)
		{
			return value == IntPtr.Zero ? null : Marshal.PtrToStringAnsi(value);
		}
	}
}
