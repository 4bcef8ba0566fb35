/*
 * Holds the native library name that every DllImport here uses, and exposes that library's native
 * module object through NativeModule.
 */
using System.Runtime.InteropServices;
using Neurotec.Interop;

namespace Neurotec.SentiSight
{
	public static class SentiSight
	{
		public const string DllName = "SentiSight";

		[DllImport(SentiSight.DllName, CallingConvention = CallingConvention.Winapi, CharSet = CharSet.Ansi)]
		private static extern int SentiSightModuleOf(
			[Out] out HNObject hValue);

		public static NModule NativeModule
		{
			get
			{
				return NObject.GetObject<NModule>(new NObject.GetObjectPlain(SentiSightModuleOf), true);
			}
		}
	}
}
