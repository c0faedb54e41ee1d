// Stands in for the J# runtime (vjslib): java.lang.reflect over System.Reflection.
using System;
using System.Reflection;
using java.lang;

namespace java.lang.reflect
{
	/// <summary>
	/// Maps java.lang.reflect onto System.Reflection. Method and Constructor call their targets
	/// through Invoker, which unboxes Java Number, Boolean and Character boxes for primitive
	/// parameters and turns reflection exceptions into Java ones. Field and Array read and write
	/// through FieldInfo and System.Array, applying Java's null and index checks.
	/// </summary>
	[Serializable] public class InvocationTargetException : java.lang.Exception
	{
		private readonly Throwable target;
		public InvocationTargetException(Throwable target) : base(null, target) { this.target = target; }
		public Throwable getTargetException() => target;
	}

	public static class Modifier
	{
		public const int PUBLIC = 0x1, PRIVATE = 0x2, PROTECTED = 0x4, STATIC = 0x8, FINAL = 0x10, INTERFACE = 0x200, ABSTRACT = 0x400;
		internal static int of(bool isPublic, bool isStatic, bool isAbstract, bool isFinal, bool isInterface) =>
			(isPublic ? PUBLIC : 0) | (isStatic ? STATIC : 0) | (isAbstract ? ABSTRACT : 0) | (isFinal && !isStatic ? FINAL : 0) | (isInterface ? INTERFACE : 0);
		public static bool isStatic(int mod) => (mod & STATIC) != 0;
	}

	/// <summary>Shared by Method and Constructor: Java boxes passed for primitive parameters are unboxed; a thrown exception becomes an InvocationTargetException.</summary>
	internal static class Invoker
	{
		internal static object[] convert(ParameterInfo[] ps, object[] args)
		{
			if (args == null) return new object[0];
			if (args.Length != ps.Length) throw new IllegalArgumentException("wrong number of arguments");
			var r = (object[])args.Clone();
			for (int i = 0; i < r.Length; i++)
			{
				Type t = ps[i].ParameterType;
				if (!t.IsPrimitive || r[i] == null) continue;
				object a = r[i];
				if (a is Number n) a = t == typeof(int) ? n.intValue() : t == typeof(long) ? n.longValue() : t == typeof(double) ? n.doubleValue() : t == typeof(float) ? n.floatValue() : t == typeof(short) ? n.shortValue() : t == typeof(sbyte) ? (object)n.byteValue() : a;
				else if (a is java.lang.Boolean b) a = b.booleanValue();
				else if (a is Character c) a = c.charValue();
				r[i] = a;
			}
			return r;
		}
		internal static object call(Func<object> f)
		{
			try { return f(); }
			catch (TargetInvocationException e) { throw new InvocationTargetException(com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e.InnerException)); }
			catch (ArgumentException e) { throw new IllegalArgumentException(e.Message); }
			catch (TargetException e) { throw new NullPointerException(e.Message); }
			catch (MemberAccessException e) { throw new IllegalAccessException(e.Message); }
		}
	}

	public sealed class Method
	{
		private readonly MethodInfo method;
		internal Method(MethodInfo m) { method = m; }
		public string getName() => method.Name;
		public Class getReturnType() => Class.FromType(method.ReturnType);
		public Class[] getParameterTypes() => Class.classes(global::System.Array.ConvertAll(method.GetParameters(), p => p.ParameterType));
		/// <summary>The exceptions a J# method declares, read from its JavaThrownExceptions attribute.</summary>
		public Class[] getExceptionTypes()
		{
			var l = new global::System.Collections.Generic.List<Class>();
			foreach (com.ms.vjsharp.cor.JavaThrownExceptionsAttribute a in method.GetCustomAttributes(typeof(com.ms.vjsharp.cor.JavaThrownExceptionsAttribute), true))
				foreach (string n in a.names)
					try { l.Add(Class.forName(n)); } catch (ClassNotFoundException) { }
			return l.ToArray();
		}
		public int getModifiers() => Modifier.of(method.IsPublic, method.IsStatic, method.IsAbstract, method.IsFinal, false);
		public object invoke(object obj, object[] args) => Invoker.call(() => method.Invoke(obj, Invoker.convert(method.GetParameters(), args)));
		public override bool Equals(object o) => o is Method m && m.method.Equals(method);
		public override int GetHashCode() => method.GetHashCode();
		public override string ToString() => method.ToString();
	}

	public sealed class Constructor
	{
		private readonly ConstructorInfo ctor;
		internal Constructor(ConstructorInfo c) { ctor = c; }
		public Class[] getParameterTypes() => Class.classes(global::System.Array.ConvertAll(ctor.GetParameters(), p => p.ParameterType));
		/// <summary>
		/// For an abstract class, ConstructorInfo.Invoke throws MemberAccessException, which
		/// Invoker turns into IllegalAccessException; Java throws InstantiationException there.
		/// </summary>
		public object newInstance(object[] args) => Invoker.call(() => ctor.Invoke(Invoker.convert(ctor.GetParameters(), args)));
	}

	public sealed class Field
	{
		private readonly FieldInfo field;
		internal Field(FieldInfo f) { field = f; }
		public string getName() => field.Name;
		public Class getType() => Class.FromType(field.FieldType);
		public object get(object obj)
		{
			if (obj == null && !field.IsStatic) throw new NullPointerException();
			return field.GetValue(obj);
		}
	}

	public static class Array
	{
		private static global::System.Array of(object a) => a == null ? throw new NullPointerException() : a as global::System.Array ?? throw new IllegalArgumentException("Argument is not an array");
		public static int getLength(object array) => of(array).Length;
		public static object get(object array, int index)
		{
			var a = of(array);
			if (index < 0 || index >= a.Length) throw new ArrayIndexOutOfBoundsException(index.ToString());
			return a.GetValue(index);
		}
		public static void set(object array, int index, object value)
		{
			var a = of(array);
			if (index < 0 || index >= a.Length) throw new ArrayIndexOutOfBoundsException(index.ToString());
			// A value of the wrong type reaches Array.SetValue, which throws InvalidCastException,
			// where Java's Array.set throws IllegalArgumentException.
			a.SetValue(value, index);
		}
		public static object newInstance(Class componentType, int length)
		{
			if (length < 0) throw new NegativeArraySizeException();
			return global::System.Array.CreateInstance(componentType.ToType(), length);
		}
	}
}
