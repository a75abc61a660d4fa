/*
 * Reads, writes and calls members by name through reflection on the target's runtime type. The
 * getters swallow every failure and return default(T); the setters and invokers let exceptions
 * propagate.
 */
using System;
using System.Reflection;

namespace GardeFen.DesignConfigAddin
{
	static class LateBindingUtil
	{
		public static T GetProperty<T> (object target, string PropertyName)
		{
			try
			{
				return (T)target.GetType().InvokeMember(
					PropertyName, BindingFlags.GetProperty, null,
					target, new object[] { });
			}
			catch (Exception ex)
			{
				// A missing member, a failing getter and a result that cannot be cast to T all end
				// here, so callers cannot tell default(T) apart from a real default value.
				return default(T);
			}
		}

		public static T GetField<T>(object target, string FieldName)
		{
			try
			{
				return (T)target.GetType().InvokeMember(
					FieldName, BindingFlags.GetField, null,
					target, new object[] { });
			}
			catch (Exception ex)
			{
				return default(T);
			}
		}

		public static void SetProperty<T> (object target, string PropertyName, T value)
		{
			target.GetType().InvokeMember(
				PropertyName, BindingFlags.SetProperty, null,
				target, new object[] { value });
		}

		public static void SetField<T>(object target, string FieldName, T value)
		{
			target.GetType().InvokeMember(
				FieldName, BindingFlags.SetField, null,
				target, new object[] { value });
		}

		public static T Invoke<T> (object target, string MethodName)
		{
			// A null argument array calls the parameterless overload.
			return (T)target.GetType().InvokeMember(MethodName, BindingFlags.InvokeMethod, null, target, null);
		}

		public static T Invoke<T>(object target, string MethodName, string Arg1)
		{
			return (T)target.GetType().InvokeMember(MethodName, BindingFlags.InvokeMethod, null, target, new object[] { Arg1 });
		}
	}
}
