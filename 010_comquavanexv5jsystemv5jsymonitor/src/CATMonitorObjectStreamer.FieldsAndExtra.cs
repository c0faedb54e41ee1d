using System;
using System.Reflection;

namespace com.quavanex.catjsystem.catjsymonitor
{
	// the members of CATMonitorObjectStreamer that stream/streamObject use
	public partial class CATMonitorObjectStreamer
	{
		// a short text shown beside an expandable value: the value itself for strings and boxed values
		private System.String getExtra(System.Object o)
		{
			if (o is System.String || o is System.ValueType || o is java.lang.Number || o is java.lang.Boolean || o is java.lang.Character)
				return o.ToString();
			return null;
		}

		// instance fields of a class and its bases, cached per class; null when reflection is refused
		private FieldInformation[] getFieldInformations(System.Type type)
		{
			lock (classFields)
			{
				FieldInformation[] result = (FieldInformation[]) classFields[type];
				if (result != null)
					return result;
				try
				{
					System.Collections.ArrayList list = new System.Collections.ArrayList();
					for (System.Type t = type; t != null; t = t.BaseType)
						foreach (FieldInfo f in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
						{
							FieldInformation fi = new FieldInformation(this);
							// modifier bits as for methods: 1 public, 2 private, 4 other
							int modifier = f.IsPublic ? 0x0001 : (f.IsPrivate ? 0x0002 : 0x0004);
							fi.completeName = modifier + "," + f.Name;
							fi.field = f;
							fi.bPrimitive = f.FieldType.IsPrimitive;
							list.Add(fi);
						}
					result = (FieldInformation[]) list.ToArray(typeof(FieldInformation));
				}
				catch (System.Exception)
				{
					return null;
				}
				classFields[type] = result;
				return result;
			}
		}
	}
}
