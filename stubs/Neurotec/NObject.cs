// Stand-in: the managed side of the native object core (objects, parts, results, the type map).
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using Neurotec.Interop;

namespace Neurotec
{
	/// <summary>
	/// A managed wrapper that owns one reference to a native object.
	/// </summary>
	public class NObject : IDisposable
	{
		public delegate int GetObjectPlain(out HNObject hValue);
		public delegate int GetObjectWithHandle(HNObject handle, out HNObject hValue);
		public delegate NObject FromHandlePlain(HNObject handle);

		private HNObject _handle;

		protected NObject(HNObject handle)
		{
			if (handle == null || handle.IsInvalid) throw new ArgumentNullException("handle");
			_handle = handle;
		}

		public HNObject SafeHandle
		{
			get
			{
				if (_handle == null) throw new ObjectDisposedException(GetType().Name);
				return _handle;
			}
		}

		public void Dispose()
		{
			if (_handle != null)
			{
				_handle.Dispose();
				_handle = null;
			}
		}

		/// <summary>
		/// A native copy of the object, wrapped as the same managed type.
		/// </summary>
		public object Clone()
		{
			HNObject handle;
			NResult.Check(NativeCore.NObjectClone(SafeHandle, out handle));
			return FromHandle<NObject>(handle);
		}

		public T GetProperty<T>(string name)
		{
			HNObject handle;
			NResult.Check(NativeCore.NObjectGetProperty(SafeHandle, name, out handle));
			using (NValue value = FromHandle<NValue>(handle))
			{
				object result = NValue.ToObject(value);
				return (T)(typeof(T).IsEnum ? Enum.ToObject(typeof(T), result) : Convert.ChangeType(result, typeof(T)));
			}
		}

		public void SetProperty<T>(string name, T value)
		{
			using (NValue nativeValue = NValue.FromObject(value))
			{
				NResult.Check(NativeCore.NObjectSetProperty(SafeHandle, name, nativeValue.SafeHandle));
			}
		}

		public static T GetObject<T>(GetObjectPlain getter, bool ownsHandle) where T : NObject
		{
			HNObject handle;
			NResult.Check(getter(out handle));
			return FromHandle<T>(handle, ownsHandle);
		}

		protected T GetObject<T>(GetObjectWithHandle getter, bool ownsHandle) where T : NObject
		{
			HNObject handle;
			NResult.Check(getter(SafeHandle, out handle));
			return FromHandle<T>(handle, ownsHandle);
		}

		public static T FromHandle<T>(HNObject handle) where T : NObject
		{
			return FromHandle<T>(handle, true);
		}

		/// <summary>
		/// Wraps the handle as the managed type mapped to its native type; null for no object.
		/// Without ownsHandle the wrapper takes a reference of its own and the caller keeps the handle.
		/// </summary>
		public static T FromHandle<T>(HNObject handle, bool ownsHandle) where T : NObject
		{
			if (handle == null || handle.IsInvalid) return null;
			RuntimeHelpers.RunClassConstructor(typeof(T).TypeHandle);
			IntPtr name;
			NResult.Check(NativeCore.NObjectGetTypeName(handle, out name));
			FromHandlePlain factory = NTypeMap.GetFactory(NativeCore.ToString(name));
			if (!ownsHandle) handle = new HNObject(NativeCore.NObjectRef(handle.DangerousGetHandle()));
			return (T)factory(handle);
		}

		public static HNObject ToHandle(NObject obj)
		{
			return obj == null ? new HNObject() : obj.SafeHandle;
		}
	}

	/// <summary>
	/// A part of an object (such as the engine's learning part) that acts on its owner's handle.
	/// </summary>
	public abstract class NObjectPartBase
	{
		protected readonly NObject _owner;

		protected NObjectPartBase(NObject owner)
		{
			if (owner == null) throw new ArgumentNullException("owner");
			_owner = owner;
		}
	}

	public static class NResult
	{
		/// <summary>
		/// Throws for a failing (negative) native result; returns any other result, a count for some calls.
		/// </summary>
		public static int Check(int result)
		{
			if (result >= 0) return result;
			string message = NativeCore.ToString(NativeCore.NErrorGetLast());
			switch (result)
			{
				case -2: throw new ArgumentNullException(null, message);
				case -3: throw new ArgumentException(message);
				case -4: throw new ArgumentOutOfRangeException(null, message);
				case -5: throw new InvalidOperationException(message);
				case -6: throw new NotSupportedException(message);
				case -7: throw new FormatException(message);
				case -8: throw new OutOfMemoryException(message);
				default: throw new IOException(string.Format("Native call failed ({0}): {1}", result, message));
			}
		}
	}

	/// <summary>
	/// Maps native types, by name, to the managed types and factories that wrap their objects.
	/// </summary>
	public static class NTypeMap
	{
		private static readonly Dictionary<string, NObject.FromHandlePlain> Factories = new Dictionary<string, NObject.FromHandlePlain>();

		static NTypeMap()
		{
			Add(NativeCore.NTypeTypeOf, typeof(NType), h => new NType(h));
			Add(NativeCore.NModuleTypeOf, typeof(NModule), h => new NModule(h));
			Add(NativeCore.NValueTypeOf, typeof(NValue), h => new NValue(h));
			Add(NativeCore.NBufferTypeOf, typeof(IO.NBuffer), h => new IO.NBuffer(h));
			Add(NativeCore.NImageTypeOf, typeof(Images.NImage), h => new Images.NImage(h));
		}

		public static void Add(NObject.GetObjectPlain typeOf, Type type, params Type[] dependencies)
		{
			Add(typeOf, type, null, dependencies);
		}

		public static void Add(NObject.GetObjectPlain typeOf, Type type, NObject.FromHandlePlain fromHandle, params Type[] dependencies)
		{
			if (typeOf == null) throw new ArgumentNullException("typeOf");
			if (type == null) throw new ArgumentNullException("type");
			HNObject handle;
			NResult.Check(typeOf(out handle));
			using (handle)
			{
				IntPtr name;
				NResult.Check(NativeCore.NTypeGetName(handle, out name));
				lock (Factories)
				{
					Factories[NativeCore.ToString(name)] = fromHandle;
				}
			}
			foreach (Type dependency in dependencies)
				RuntimeHelpers.RunClassConstructor(dependency.TypeHandle);
		}

		internal static NObject.FromHandlePlain GetFactory(string typeName)
		{
			NObject.FromHandlePlain factory;
			lock (Factories)
			{
				Factories.TryGetValue(typeName, out factory);
			}
			if (factory == null) throw new NotSupportedException("No managed type wraps native type " + typeName);
			return factory;
		}
	}

	public sealed class NType : NObject
	{
		internal NType(HNObject handle)
			: base(handle)
		{
		}

		public string Name
		{
			get
			{
				IntPtr name;
				NResult.Check(NativeCore.NTypeGetName(SafeHandle, out name));
				return NativeCore.ToString(name);
			}
		}
	}

	public sealed class NModule : NObject
	{
		internal NModule(HNObject handle)
			: base(handle)
		{
		}
	}
}
