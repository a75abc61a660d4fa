/*
 * Wraps Type.InvokeMember so callers can read properties and fields and call methods on objects
 * known only at run time, such as COM objects, casting each result to T.
 */
using System;
using System.Reflection;

/// <summary>
/// Utility class for late binding. Late binding is used for example in Api Addins implementation whenever addin implementation 
/// cannot reference by an assembly reference. 
/// </summary>
internal static class LateBindingUtil
{
    public static T GetProperty<T>(object target, string PropertyName)
    {
        try
        {
            return (T)target.GetType().InvokeMember(PropertyName,
            BindingFlags.GetProperty, null, target, new Object[] { });
        }
        catch (Exception)
        {
            // Property and field reads swallow every exception, including a null target or a
            // failed cast, and return default(T). A failed read therefore looks like null, 0 or
            // false.
            return default(T);
        }
    }

    public static T GetField<T>(object target, string FieldName)
    {
        try
        {
            return (T)target.GetType().InvokeMember(FieldName,
               BindingFlags.GetField, null, target, new Object[] { });
        }
        catch (Exception)
        {
            return default(T);
        }
    }

    /// <summary>
    /// The Invoke overloads catch nothing, so missing members, bad arguments and cast failures
    /// reach the caller.
    /// </summary>
    public static T Invoke<T>(object target, string method)
    {
        return (T)target.GetType().InvokeMember(method,
            BindingFlags.InvokeMethod, null, target, new Object[] { });
    }

    public static T Invoke<T>(object target, string method, string Arg1)
    {
        return (T)target.GetType().InvokeMember(method,
            BindingFlags.InvokeMethod, null, target, new Object[] { Arg1 });
    }

    public static T Invoke<T>(object target, string method, ref Object[] args)
    {
        // The caller's array is passed through as the argument list, so by-reference parameters of
        // the target can write back into it.
        return (T)target.GetType().InvokeMember(method,
            BindingFlags.InvokeMethod, null, target, args);
    }
}
