// Stand-in: a native value (string, number, boolean or object) that carries ids and settings.
using System;
using Neurotec.Interop;

namespace Neurotec
{
	public sealed class NValue : NObject
	{
		internal NValue(HNObject handle)
			: base(handle)
		{
		}

		public static NValue FromObject(object value)
		{
			NObject obj = value as NObject;
			TypeCode kind = obj != null ? TypeCode.Object : Convert.GetTypeCode(value);
			long i = 0;
			double d = 0;
			switch (kind)
			{
				case TypeCode.Empty:
				case TypeCode.Object:
				case TypeCode.String:
					break;
				case TypeCode.Single:
				case TypeCode.Double:
				case TypeCode.Decimal:
					kind = TypeCode.Double;
					d = Convert.ToDouble(value);
					break;
				case TypeCode.Boolean:
				case TypeCode.Char:
				case TypeCode.SByte:
				case TypeCode.Byte:
				case TypeCode.Int16:
				case TypeCode.UInt16:
				case TypeCode.Int32:
				case TypeCode.UInt32:
				case TypeCode.Int64:
					i = Convert.ToInt64(value);
					break;
				default:
					throw new NotSupportedException("Values of type " + value.GetType() + " are not supported");
			}
			HNObject handle;
			NResult.Check(NativeCore.NValueCreate(kind, i, d, value as string, ToHandle(obj), out handle));
			return new NValue(handle);
		}

		public static object ToObject(NValue value)
		{
			if (value == null) throw new ArgumentNullException("value");
			TypeCode kind;
			long i;
			double d;
			IntPtr s;
			HNObject o;
			NResult.Check(NativeCore.NValueGet(value.SafeHandle, out kind, out i, out d, out s, out o));
			switch (kind)
			{
				case TypeCode.Empty: return null;
				case TypeCode.Object: return FromHandle<NObject>(o);
				case TypeCode.String: return NativeCore.ToString(s);
				case TypeCode.Double: return d;
				default: return Convert.ChangeType(i, kind);
			}
		}
	}
}
