// Stand-in: collections over native objects, read and written through the native calls that the
// deriving classes supply.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Neurotec.Interop;

namespace Neurotec.Collections.ObjectModel
{
	/// <summary>
	/// A read-only list of native objects that belong to the owner.
	/// </summary>
	public abstract class NObjectReadOnlyCollection<T> : NObjectPartBase, IEnumerable<T> where T : NObject
	{
		protected NObjectReadOnlyCollection(NObject owner)
			: base(owner)
		{
		}

		protected abstract int GetNative(HNObject handle, int index, out HNObject hValue);

		protected abstract int GetCountNative(HNObject handle, out int value);

		protected virtual int GetAllNative(HNObject handle, IntPtr arValues, int valuesLength)
		{
			throw new NotSupportedException();
		}

		protected virtual bool SupportsGetAll
		{
			get { return false; }
		}

		public int Count
		{
			get
			{
				int count;
				NResult.Check(GetCountNative(_owner.SafeHandle, out count));
				return count;
			}
		}

		public T this[int index]
		{
			get
			{
				HNObject handle;
				NResult.Check(GetNative(_owner.SafeHandle, index, out handle));
				return NObject.FromHandle<T>(handle);
			}
		}

		public T[] ToArray()
		{
			if (!SupportsGetAll)
			{
				T[] items = new T[Count];
				for (int i = 0; i < items.Length; i++) items[i] = this[i];
				return items;
			}
			using (ObjectArray array = new ObjectArray(Count))
			{
				int count = NResult.Check(GetAllNative(_owner.SafeHandle, array.Ptr, array.Length));
				return Array.ConvertAll(array.ToArray(count), item => (T)item);
			}
		}

		public IEnumerator<T> GetEnumerator()
		{
			return ((IEnumerable<T>)ToArray()).GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	/// <summary>
	/// A list of structures held by a native object.
	/// </summary>
	public abstract class StructCollection<T> : NObjectPartBase, IEnumerable<T> where T : struct
	{
		protected StructCollection(NObject owner)
			: base(owner)
		{
		}

		protected abstract int GetNative(HNObject handle, int index, out T value);

		protected abstract int SetNative(HNObject handle, int index, ref T value);

		protected abstract int InsertNative(HNObject handle, int index, ref T value);

		protected abstract int GetCountNative(HNObject handle, out int value);

		protected abstract int RemoveAtNative(HNObject handle, int index);

		protected abstract int ClearNative(HNObject handle);

		protected virtual int GetAllOutNative(HNObject handle, out IntPtr arValues, out int valueCount)
		{
			throw new NotSupportedException();
		}

		protected virtual int AddWithOutIndexNative(HNObject handle, ref T value, out int index)
		{
			throw new NotSupportedException();
		}

		protected virtual int GetCapacityNative(HNObject handle, out int value)
		{
			throw new NotSupportedException();
		}

		protected virtual int SetCapacityNative(HNObject handle, int value)
		{
			throw new NotSupportedException();
		}

		protected virtual bool SupportsGetAll
		{
			get { return false; }
		}

		protected virtual bool SupportsGetAllOut
		{
			get { return false; }
		}

		protected virtual bool SupportsAddWithOutIndex
		{
			get { return false; }
		}

		public int Count
		{
			get
			{
				int count;
				NResult.Check(GetCountNative(_owner.SafeHandle, out count));
				return count;
			}
		}

		public T this[int index]
		{
			get
			{
				T value;
				NResult.Check(GetNative(_owner.SafeHandle, index, out value));
				return value;
			}
			set
			{
				NResult.Check(SetNative(_owner.SafeHandle, index, ref value));
			}
		}

		/// <summary>
		/// Appends the value and returns its index.
		/// </summary>
		public int Add(T value)
		{
			if (SupportsAddWithOutIndex)
			{
				int index;
				NResult.Check(AddWithOutIndexNative(_owner.SafeHandle, ref value, out index));
				return index;
			}
			int count = Count;
			Insert(count, value);
			return count;
		}

		public void Insert(int index, T value)
		{
			NResult.Check(InsertNative(_owner.SafeHandle, index, ref value));
		}

		public void RemoveAt(int index)
		{
			NResult.Check(RemoveAtNative(_owner.SafeHandle, index));
		}

		public void Clear()
		{
			NResult.Check(ClearNative(_owner.SafeHandle));
		}

		public T[] ToArray()
		{
			if (!SupportsGetAllOut)
			{
				T[] items = new T[Count];
				for (int i = 0; i < items.Length; i++) items[i] = this[i];
				return items;
			}
			IntPtr values;
			int count;
			NResult.Check(GetAllOutNative(_owner.SafeHandle, out values, out count));
			try
			{
				T[] items = new T[count];
				int size = Marshal.SizeOf(typeof(T));
				for (int i = 0; i < count; i++)
					items[i] = (T)Marshal.PtrToStructure(new IntPtr(values.ToInt64() + i * size), typeof(T));
				return items;
			}
			finally
			{
				NativeCore.NFree(values);
			}
		}

		public IEnumerator<T> GetEnumerator()
		{
			return ((IEnumerable<T>)ToArray()).GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	/// <summary>
	/// A native array of the handles of the given objects (null entries stay null) for one call;
	/// no array (a null pointer) for null or no objects.
	/// </summary>
	public sealed class NObjectArray<T> : IDisposable where T : NObject
	{
		private readonly T[] _objects;

		public NObjectArray(T[] objects)
		{
			_objects = objects;
			if (objects == null || objects.Length == 0) return;
			Ptr = Marshal.AllocHGlobal(objects.Length * IntPtr.Size);
			for (int i = 0; i < objects.Length; i++)
				Marshal.WriteIntPtr(Ptr, i * IntPtr.Size, objects[i] == null ? IntPtr.Zero : objects[i].SafeHandle.DangerousGetHandle());
		}

		public IntPtr Ptr { get; private set; }

		public void Dispose()
		{
			if (Ptr != IntPtr.Zero) Marshal.FreeHGlobal(Ptr);
			Ptr = IntPtr.Zero;
			GC.KeepAlive(_objects);
		}
	}
}
