// Stand-in: native object handles and the arrays of them that the wrapper passes to native code.
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Interop
{
	/// <summary>
	/// A counted reference to a native object; releasing it drops the reference.
	/// </summary>
	public sealed class HNObject : SafeHandle
	{
		public HNObject()
			: base(IntPtr.Zero, true)
		{
		}

		internal HNObject(IntPtr handle)
			: base(IntPtr.Zero, true)
		{
			SetHandle(handle);
		}

		public override bool IsInvalid
		{
			get { return handle == IntPtr.Zero; }
		}

		protected override bool ReleaseHandle()
		{
			NativeCore.NObjectUnref(handle);
			return true;
		}
	}

	/// <summary>
	/// A native array of object handles that native code fills; ToArray takes the handles over.
	/// </summary>
	public sealed class ObjectArray : IDisposable
	{
		public ObjectArray(int length)
		{
			Length = length;
			Ptr = Marshal.AllocHGlobal(Math.Max(length, 1) * IntPtr.Size);
			for (int i = 0; i < length; i++)
				Marshal.WriteIntPtr(Ptr, i * IntPtr.Size, IntPtr.Zero);
		}

		public IntPtr Ptr { get; private set; }

		public int Length { get; private set; }

		/// <summary>
		/// Values come back as the objects they hold, other native objects as their wrappers.
		/// </summary>
		public object[] ToArray(int count)
		{
			object[] result = new object[Math.Min(count, Length)];
			for (int i = 0; i < result.Length; i++)
			{
				HNObject handle = new HNObject(Marshal.ReadIntPtr(Ptr, i * IntPtr.Size));
				Marshal.WriteIntPtr(Ptr, i * IntPtr.Size, IntPtr.Zero);
				NObject obj = NObject.FromHandle<NObject>(handle);
				NValue value = obj as NValue;
				if (value != null)
				{
					result[i] = NValue.ToObject(value);
					value.Dispose();
				}
				else
				{
					result[i] = obj;
				}
			}
			return result;
		}

		public void Dispose()
		{
			if (Ptr != IntPtr.Zero)
			{
				for (int i = 0; i < Length; i++)
					NativeCore.NObjectUnref(Marshal.ReadIntPtr(Ptr, i * IntPtr.Size));
				Marshal.FreeHGlobal(Ptr);
				Ptr = IntPtr.Zero;
			}
		}
	}

	/// <summary>
	/// Direct access to the bytes behind a buffer.
	/// </summary>
	public interface IBufferByteAccess
	{
		void Buffer(out IntPtr value);
	}
}
