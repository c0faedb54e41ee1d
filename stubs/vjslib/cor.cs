// Stands in for the J# runtime (vjslib): the com.ms.vjsharp.cor metadata attributes the converted code carries,
// and its JavaException wrapper.
using System;
using System.Linq;

namespace com.ms.vjsharp.cor
{
	[AttributeUsage(AttributeTargets.All, AllowMultiple = true)]
	public class JavaFlagsAttribute : Attribute { public JavaFlagsAttribute(int flags) { } }
	[AttributeUsage(AttributeTargets.All, AllowMultiple = true)]
	public class JavaThrownExceptionsAttribute : Attribute
	{
		/// <summary>Java class names of the declared exceptions; the text is "count;a/b/C;a/b/D;".</summary>
		internal readonly string[] names;
		public JavaThrownExceptionsAttribute(params string[] texts)
		{
			names = texts.SelectMany(t => t.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Skip(1)).Select(n => n.Replace('/', '.')).ToArray();
		}
	}
	[AttributeUsage(AttributeTargets.All)]
	public class JavaInterfaceAttribute : Attribute { }
	[AttributeUsage(AttributeTargets.All)]
	public class JavaInterfacesAttribute : Attribute { public JavaInterfacesAttribute(string names) { } }
	[AttributeUsage(AttributeTargets.All)]
	public class InnerAttribute : Attribute { }
}

namespace com.ms.vjsharp.cor
{
	/// <summary>A .NET exception carried through Java code: message and inner exception are the wrapped one's.</summary>
	public class JavaException : Exception
	{
		public JavaException(Exception inner, int flags) : base(inner.Message, inner) { }
	}
}
