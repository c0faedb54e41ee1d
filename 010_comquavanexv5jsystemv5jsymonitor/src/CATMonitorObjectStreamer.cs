/*
 * Serialises one object's state into text records for the debug client and lets the client call
 * methods on it. stream(stack) must be called first: it empties the table of registered objects,
 * registers the root as id 0, and writes the root record, the caller's stack and the method list.
 * stream(int) then lists the fields or elements of the object with that id and registers the
 * non-primitive values it meets, so the client can walk the object graph one step at a time. Text
 * values pass through encode, and both stream methods return their output through
 * CATMonitorUtil.pack.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using ArrayList = System.Collections.ArrayList;
using List = System.Collections.IList;

namespace com.quavanex.catjsystem.catjsymonitor
{
	public partial class CATMonitorObjectStreamer {
		
		private System.Text.StringBuilder sb;
		private System.Object reference;
		/// <summary>
		/// Reused by encode for every string; it is reset before each write.
		/// </summary>
		private java.io.ByteArrayOutputStream baos;
		private java.io.DataOutputStream dos;
		
		/// <summary>
		/// Objects that have ids; an id is an index into this array and stays valid until the next
		/// stream(stack) call.
		/// </summary>
		private System.Object[] subObjects;
		private int count;
		private const int INCREMENT = 100;
		
		private static Hashtable classFields = new Hashtable();
		
		public CATMonitorObjectStreamer(System.Object o)
		{
			baos = new java.io.ByteArrayOutputStream();
			dos = new java.io.DataOutputStream(baos);
			reference = o;
		}
		
        public virtual System.String stream(System.String stack)
		{
			sb = new System.Text.StringBuilder(4096);
			// this reference
			subObjects = new System.Object[1000];
			count = 0;
			// The root is registered on an emptied table, so its id is 0.
			sb.Append(registerObject(reference));
			sb.Append(",").Append("0");
			sb.Append(",").Append(demangle(reference.GetType().FullName, - 1));
			sb.Append(",").Append('u');
			// For an array the length goes into the type name, e.g. an int array of 5 is shown as
			// System.Int32[5].
			int dims = (!reference.GetType().IsArray ? - 1 : ((System.Array) reference).Length);
			sb.Append(demangle(reference.GetType().FullName, dims));
			sb.Append("\n");
			// Replacing line breaks with '#' keeps the whole stack trace on one record line.
			sb.Append(stack.Replace('\n','#'));
			sb.Append("\n");
			
			// also append methods
			System.Reflection.MethodInfo[] methods = reference.GetType().GetMethods(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.FlattenHierarchy);
			for (int i = 0; i < methods.Length; i++)
			{
				MethodAttributes attributes = methods[i].Attributes;
				int modifier = 0;
				// Modifier is 1 when the public access test passes, otherwise 2 when the private
				// test passes, otherwise 4, plus 8 for static; e.g. a public static method gives
				// 9.
				if((attributes & MethodAttributes.Public).Equals(MethodAttributes.Public)) 
				{
					modifier |= 0x0001;
				}
				else if((attributes & MethodAttributes.Private).Equals(MethodAttributes.Private)) 
				{
					modifier |= 0x0002;
				}
				else 
				{
					modifier |= 0x0004;
				}

				if((attributes & MethodAttributes.Static).Equals(MethodAttributes.Static)) 
				{
					modifier |= 0x0008;
				}
				
				sb.Append(modifier).Append(' ');
				// Each method line holds the modifier, return type, name and parameter types,
				// separated by spaces.
				sb.Append(methods[i].ReturnType.FullName).Append(' ');
				sb.Append(methods[i].Name).Append(' ');
				ParameterInfo[] parameters = methods[i].GetParameters();
				for(int j = 0;j < parameters.Length;j++)
				{
					sb.Append(parameters[j].ParameterType.FullName).Append(' ');
				}
				sb.Append("\n");
			}
			return CATMonitorUtil.pack(sb.ToString());
		}
		
        public virtual System.String stream( int iobj)
		{
			sb = new System.Text.StringBuilder(4096);
			// Ids outside 0..count-1 give an 'unregistered object' record instead of fields.
			if (iobj >= 0 && iobj < count)
				streamObject(subObjects[iobj]);
			else
			{
				sb.Append("-1");
				sb.Append(",").Append("0");
				sb.Append(",").Append('?');
				sb.Append(",").Append("u? unregistered object");
			}
            return CATMonitorUtil.pack(sb.ToString());
		}
		
		private void  streamObject(System.Object o)
		{
			if (o.GetType().IsArray)
			{
				System.String s = o.GetType().FullName;
				int l = s.IndexOf('[');
				int r = s.LastIndexOf(']');
				// The dimension count is the number of '[' and ',' characters in the brackets,
				// e.g. "[]" gives 1 and "[,]" gives 2.
				int dim = 0;
				for (int k = l; k <= r; k++)
					if (s[k] == '[' || s[k] == ',')
						dim++;

                java.lang.System.@out.println("array " + s + " " + dim);

				System.Array arr = (System.Array) o;
				int len = arr.Length;
				// Drops the last bracket group, e.g. "[]" or "[,]", to name the elements.
				System.String rawclass = s.Substring(0, s.LastIndexOf('['));
				int[] idx = new int[arr.Rank];
				for (int i = 0; i < len; i++)
				{
					int rem = i;
					// Turns the flat position i into per-dimension indices, with the last
					// dimension changing fastest; e.g. in a 2x3 array with zero lower bounds, i=4
					// gives [1,1].
					for (int d = arr.Rank - 1; d >= 0; d--)
					{
						idx[d] = arr.GetLowerBound(d) + rem % arr.GetLength(d);
						rem /= arr.GetLength(d);
					}
					System.Text.StringBuilder index = new System.Text.StringBuilder();
					for (int d = 0; d < idx.Length; d++)
					{
						if (d > 0)
							index.Append(',');
						index.Append(idx[d]);
					}
					System.Object element = arr.GetValue(idx);
					if (i > 0)
						sb.Append('\n');
					// Nulls, and primitive elements of an array whose bracket count equals its
					// rank, are written inline as text with id -1.
					if (element == null || (dim == arr.Rank && element.GetType().IsPrimitive))
					{	// last primitive array dimension
						sb.Append("-1");
						sb.Append(",").Append("0");
						sb.Append(",").Append(rawclass).Append('[').Append(index.ToString()).Append(']');
						sb.Append(",");
						if (element == null)
							sb.Append("unull");
						else
						{
							sb.Append('t');
							sb.Append(encode(element.ToString()));
						}
					}
					else
					{
						int dims = (!element.GetType().IsArray ? - 1 : ((System.Array) element).Length);
						// Empty arrays are not registered and get id -1; other values get an id
						// the client can pass to stream(int).
						sb.Append((dims != 0?registerObject(element):- 1));
						sb.Append(",").Append("0");
						sb.Append(",").Append(rawclass).Append('[').Append(index.ToString()).Append(']');
						sb.Append(",").Append('u');
						sb.Append(demangle(element.GetType().FullName, dims));
						System.String extra = getExtra(element);
						if (extra != null)
						{
							sb.Append(",t");
							sb.Append(encode(extra));
						}
					}
				}
			}
			else
			{
				// A null result from getFieldInformations yields a single 'cannot get fields'
				// record in place of field lines.
				FieldInformation[] fields = getFieldInformations(o.GetType());
				if (fields == null)
				{
					sb.Append("-1");
					sb.Append(",").Append("0");
					sb.Append(",").Append(o.GetType().FullName);
					sb.Append(",").Append('u');
					sb.Append("? cannot get fields");
				}
				else
				{
					for (int i = 0; i < fields.Length; i++)
					{
						if (i > 0)
							sb.Append('\n');
						FieldInformation fi = fields[i];
						System.Object value = fi.field.GetValue(o);
						// Null and primitive field values are written inline with id -1; other
						// values are registered for later browsing.
						if (value == null || fi.bPrimitive)
						{
							sb.Append("-1");
							sb.Append(",").Append(fi.completeName);
							sb.Append(",");
							if (value == null)
								sb.Append("unull");
							else
							{
								sb.Append('t');
								sb.Append(encode(value.ToString()));
							}
						}
						else
						{
							int dims = (!value.GetType().IsArray ? - 1 : ((System.Array) value).Length);
							sb.Append((dims != 0?registerObject(value):- 1));
							sb.Append(",").Append(fi.completeName);
							sb.Append(",").Append('u'); // not set if primitive/null 
							sb.Append(demangle(value.GetType().FullName, dims));
							System.String extra = getExtra(value);
							if (extra != null)
							{
								sb.Append(",t");
								sb.Append(encode(extra));
							}
						}
					}
				}
			}
		}
		
		private System.String encode(System.String s)
		{
			// writeUTF puts the string's 2-byte length in front, so "ab" becomes bytes 00 02 61 62
			// and the result "00026162".
			baos.reset();
			dos.writeUTF(s);
			sbyte[] buf = baos.toByteArray();
			java.lang.StringBuffer r = new java.lang.StringBuffer();
			for (int i = 0; i < buf.Length; i++)
			{
				int v = buf[i];
				// The bytes are signed; adding 256 maps e.g. -1 to 255, which is written as FF.
				if (v < 0)
					v += 256;
				r.append(hexa[v / 16]);
				r.append(hexa[v % 16]);
			}
			return r.ToString();
		}
		
		private static readonly char[] hexa = {'0', '1', '2', '3', '4', '5', '6', '7', '8', '9', 'A', 'B', 'C', 'D', 'E', 'F'};
		
		private System.String demangle(System.String className, int dimension)
		{
			if (dimension == - 1)
				return className;
			// Inserts the length before the last ']': System.Int32[] with length 5 gives
			// System.Int32[5], and System.Int32[,] with 6 gives System.Int32[,6]; names without
			// ']' come back unchanged.
			int p = className.LastIndexOf(']');
			if (p == - 1)
				return className;
            return (new java.lang.StringBuffer()).append(
                className.Substring(0, (p) - (0))).append( 
                dimension).append( 
                className.Substring(p)).ToString();
        }
		
		[MethodImpl(MethodImplOptions.Synchronized)]
		private int registerObject(object o)
		{
			int i;
			// The lookup compares references, so one object instance keeps its first id; the scan
			// grows linearly with count.
			for (i = 0; i < count; i++)
				if (subObjects[i] == o)
					return i;
			if (count == subObjects.Length)
			{
				object[] buf = new object[count + INCREMENT];
				java.lang.System.arraycopy(subObjects, 0, buf, 0, count);
				subObjects = buf;
			}
			subObjects[count++] = o;
			return i;
        }

		private class FieldInformation
		{
            public System.String completeName; //field name
            public FieldInfo field; //field
            public bool bPrimitive; //field type
            internal CATMonitorObjectStreamer c;
            public FieldInformation(CATMonitorObjectStreamer enclosingInstance)
            {
                this.c = enclosingInstance;
            }
		}
		
		public virtual System.Object getReference()
		{
			return reference;
		}
		
		/// <exception cref="Exception"></exception>
		public virtual System.String executeMethod(System.String methodName, System.String[] parameterTypes, System.String[] parameterValues)
		{
			// Type names are resolved through java.lang.Class.forName; parameterValues must not be
			// longer than parameterTypes, because each value is paired with the type at the same
			// index.
			System.Type[] types = new System.Type[parameterTypes.Length];
			for (int i = 0; i < types.Length; i++)
			{
                types[i] = java.lang.Class.ToType(java.lang.Class.forName(parameterTypes[i]));
            }
			object[] arguments = new object[parameterValues.Length];
			for (int j = 0; j < arguments.Length; j++)
                if (types[j] == typeof(System.String))
                    arguments[j] = parameterValues[j];
                else if (types[j].IsPrimitive)
				{
					// Primitive arguments are parsed from their text, e.g. "42" for Int32.
					arguments[j] = Convert.ChangeType(parameterValues[j],types[j]);
                }
				else
				{
					// Other types need a public constructor taking the type resolved from
					// java.lang.String, which gets the text; without one the call fails before any
					// method is looked up.
					System.Type[] t = new System.Type[] { java.lang.Class.ToType(java.lang.Class.forName("java.lang.String")) };
					System.Reflection.ConstructorInfo constructor = types[j].GetConstructor(t);
					if (constructor != null)
					{
						object[] methodParams = new object[] { parameterValues[j] };
					    arguments[j] = constructor.Invoke(methodParams);
					}
					else
						throw new java.lang.Exception("cannot instantiate " + types[j].FullName + " from " + parameterValues[j]);
				}

			MethodInfo[] methods = reference.GetType().GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.FlattenHierarchy);
			for (int i = 0; i < methods.Length; i++)
				if (methods[i].Name.Equals(methodName))
				{
					ParameterInfo[] infos = methods[i].GetParameters();
                    // A method matches only when its name is equal and its parameter types are
                    // exactly equal, in order; the first match is invoked on the reference.
                    if (infos.Length == types.Length)
                    {
                        bool ok = true;
                        for (int j = 0; j < infos.Length; j++)
                            if (infos[j].ParameterType != types[j])
                            {
                                ok = false;
                                break;
                            }
                        if (ok)
                        {
                            object output = methods[i].Invoke(reference, arguments);
                            // The result is returned as its ToString text; a null or void result
                            // gives null.
                            return (output != null ? output.ToString() : null);
                        }
                    }
                }
			
			// Reached when no method matches by name and parameter types.
			throw new java.lang.Exception("cannot find method");
        }

        public override System.String ToString()
        {
            return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
        }
	}
}
