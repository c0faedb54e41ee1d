// Stands in for the J# runtime (vjslib): java.util collections, StringTokenizer, Properties and dates over .NET.
using System;
using System.Collections.Generic;
using System.Globalization;
using java.lang;

namespace java.util
{
	/// <summary>
	/// Rebuilds java.util over .NET lists, sets and dictionaries. AbstractCollection derives size,
	/// contains, iteration, equality and printing from each subclass's ordered items list. HashMap
	/// keeps a dictionary plus an insertion-order key list, which its MapView key, value and entry
	/// views read. Date, TimeZone, Calendar and SimpleDateFormat share milliseconds since 1970,
	/// converted through TimeZoneInfo.
	/// </summary>
	public interface Enumeration { bool hasMoreElements(); object nextElement(); }
	public interface Iterator { bool hasNext(); object next(); void remove(); }
	public interface Collection
	{
		int size();
		bool isEmpty();
		bool contains(object o);
		bool add(object o);
		bool remove(object o);
		void clear();
		Iterator iterator();
		object[] toArray();
		object[] toArray(object[] a);
	}
	public interface List : Collection
	{
		object get(int index);
		object set(int index, object element);
		void add(int index, object element);
		object remove(int index);
		int indexOf(object o);
	}
	public interface Set : Collection { }
	public interface Map
	{
		int size();
		bool isEmpty();
		object get(object key);
		object put(object key, object value);
		object remove(object key);
		bool containsKey(object key);
		void clear();
		Set keySet();
		Collection values();
		Set entrySet();
		public interface Entry { object getKey(); object getValue(); object setValue(object value); }
	}
	[Serializable] public class EmptyStackException : RuntimeException { }
	[Serializable] public class NoSuchElementException : RuntimeException
	{
		public NoSuchElementException() { }
		public NoSuchElementException(string message) : base(message) { }
	}

	/// <summary>Enumeration/Iterator over a list: a live list removes in place, a snapshot removes through the remover.</summary>
	internal class ListCursor : Enumeration, Iterator
	{
		private readonly IList<object> list;
		private readonly Action<object> remover;
		private readonly bool live;
		private int pos, last = -1;
		internal ListCursor(IList<object> list, Action<object> remover, bool live = false) { this.list = list; this.remover = remover; this.live = live; }
		public bool hasMoreElements() => pos < list.Count;
		public object nextElement()
		{
			if (pos >= list.Count) throw new NoSuchElementException();
			last = pos;
			return list[pos++];
		}
		public bool hasNext() => hasMoreElements();
		public object next() => nextElement();
		public void remove()
		{
			if (last < 0 || remover == null && !live) throw new IllegalStateException();
			if (live) list.RemoveAt(pos = last); else remover(list[last]);
			last = -1;
		}
	}

	public abstract class AbstractCollection : Collection
	{
		internal abstract IList<object> items { get; }
		public abstract bool add(object o);
		public abstract bool remove(object o);
		public abstract void clear();
		public virtual int size() => items.Count;
		public virtual bool isEmpty() => items.Count == 0;
		public virtual bool contains(object o) => indexIn(items, o) >= 0;
		/// <summary>
		/// Walks a copy of the items, so changes made outside the iterator never raise
		/// ConcurrentModificationException as Java's HashSet and TreeSet iterators do.
		/// </summary>
		public virtual Iterator iterator() => new ListCursor(new List<object>(items), x => remove(x));
		public virtual object[] toArray() { var a = new object[items.Count]; items.CopyTo(a, 0); return a; }
		public virtual object[] toArray(object[] a)
		{
			if (a.Length < items.Count) a = (object[])System.Array.CreateInstance(a.GetType().GetElementType(), items.Count);
			for (int i = 0; i < items.Count; i++) a[i] = items[i];
			if (a.Length > items.Count) a[items.Count] = null;
			return a;
		}
		public virtual bool addAll(Collection c) { bool changed = false; for (Iterator i = c.iterator(); i.hasNext();) changed |= add(i.next()); return changed; }
		internal static int indexIn(IList<object> l, object o)
		{
			for (int i = 0; i < l.Count; i++) if (NullSafe.eq(o, l[i])) return i;
			return -1;
		}
		/// <summary>Java's equality of collections: lists equal element by element in order, sets equal when they hold the same elements.</summary>
		public override bool Equals(object o)
		{
			if (ReferenceEquals(o, this)) return true;
			if (this is List)
			{
				if (!(o is List l) || l.size() != items.Count) return false;
				for (int i = 0; i < items.Count; i++) if (!NullSafe.eq(items[i], l.get(i))) return false;
				return true;
			}
			if (this is Set)
			{
				if (!(o is Set s) || s.size() != items.Count) return false;
				foreach (object x in items) if (!s.contains(x)) return false;
				return true;
			}
			return false;
		}
		public override int GetHashCode()
		{
			int h = this is List ? 1 : 0;
			foreach (object x in items) h = (this is List ? 31 * h : h) + (x == null ? 0 : x.GetHashCode());
			return h;
		}
		public override string ToString()
		{
			var sb = new System.Text.StringBuilder("[");
			for (int i = 0; i < items.Count; i++) sb.Append(i > 0 ? ", " : "").Append(com.ms.vjsharp.lang.StringImpl.valueOf(items[i]));
			return sb.Append(']').ToString();
		}
	}

	public class ArrayList : AbstractCollection, List
	{
		internal readonly List<object> list;
		internal override IList<object> items => list;
		public ArrayList() { list = new List<object>(); }
		public ArrayList(int capacity) { list = new List<object>(capacity); }
		public ArrayList(Collection c) : this() { addAll(c); }
		internal void check(int index, int max) { if (index < 0 || index >= max) throw new ArrayIndexOutOfBoundsException(index + " >= " + max); }
		public override bool add(object o) { list.Add(o); return true; }
		public virtual void add(int index, object o) { check(index, list.Count + 1); list.Insert(index, o); }
		public virtual object get(int index) { check(index, list.Count); return list[index]; }
		public virtual object set(int index, object o) { check(index, list.Count); object old = list[index]; list[index] = o; return old; }
		public override bool remove(object o) { int i = indexOf(o); if (i < 0) return false; list.RemoveAt(i); return true; }
		public virtual object remove(int index) { check(index, list.Count); object old = list[index]; list.RemoveAt(index); return old; }
		public virtual int indexOf(object o) => indexIn(list, o);
		public override void clear() => list.Clear();
		/// <summary>
		/// Iterates the live list with no ConcurrentModificationException; Java's ArrayList
		/// iterator fails fast when the list changes outside it.
		/// </summary>
		public override Iterator iterator() => new ListCursor(list, null, true);
	}

	public class Vector : ArrayList
	{
		public Vector() { }
		public Vector(int capacity) : base(capacity) { }
		public virtual void addElement(object o) => list.Add(o);
		public virtual object elementAt(int index) => get(index);
		public virtual void insertElementAt(object o, int index) => add(index, o);
		public virtual bool removeElement(object o) => remove(o);
		public virtual void removeElementAt(int index) => remove(index);
		public virtual void removeAllElements() => list.Clear();
		/// <summary>
		/// A negative start index reaches List's indexer and throws ArgumentOutOfRangeException,
		/// where Java's Vector.indexOf throws IndexOutOfBoundsException.
		/// </summary>
		public virtual int indexOf(object o, int index) { for (int i = index; i < list.Count; i++) if (NullSafe.eq(o, list[i])) return i; return -1; }
		/// <summary>
		/// An array that is too short makes List.CopyTo throw ArgumentException, where Java throws
		/// IndexOutOfBoundsException.
		/// </summary>
		public virtual void copyInto(object[] array) => list.CopyTo(array, 0);
		public virtual Enumeration elements() => new ListCursor(list, null);
		/// <summary>
		/// The copy shares this vector's backing List, so a change to one shows in the other;
		/// Java's Vector.clone copies the element array.
		/// </summary>
		public virtual object MemberwiseClone() => base.MemberwiseClone();
	}

	public class Stack : Vector
	{
		public virtual object push(object o) { list.Add(o); return o; }
		public virtual object peek() { if (list.Count == 0) throw new EmptyStackException(); return list[list.Count - 1]; }
		public virtual object pop() { object o = peek(); list.RemoveAt(list.Count - 1); return o; }
	}

	/// <summary>Set kept in insertion order over a .NET hash set.</summary>
	public class HashSet : AbstractCollection, Set
	{
		private readonly List<object> order = new List<object>();
		private readonly HashSet<object> set = new HashSet<object>(new NullSafe());
		internal override IList<object> items => order;
		public HashSet() { }
		public HashSet(int capacity) { }
		public HashSet(Collection c) { addAll(c); }
		public override bool add(object o) { if (!set.Add(o)) return false; order.Add(o); return true; }
		public override bool remove(object o) { if (!set.Remove(o)) return false; order.RemoveAt(indexIn(order, o)); return true; }
		public override bool contains(object o) => set.Contains(o);
		public override void clear() { set.Clear(); order.Clear(); }
	}

	/// <summary>Sorted set: elements compare by Comparable, strings by UTF-16 code units as in Java.</summary>
	public class TreeSet : AbstractCollection, Set
	{
		private readonly List<object> sorted = new List<object>();
		internal override IList<object> items => sorted;
		public TreeSet() { }
		public TreeSet(Collection c) { addAll(c); }
		internal static int compare(object a, object b) =>
			a is string s ? string.CompareOrdinal(s, (string)b) : a is Comparable c ? c.compareTo(b) : a is IComparable d ? d.CompareTo(b) : throw new ClassCastException(a.GetType().FullName);
		private int find(object o) { if (o == null) throw new NullPointerException(); return sorted.BinarySearch(o, Comparer<object>.Create(compare)); }
		public override bool add(object o) { int i = find(o); if (i >= 0) return false; sorted.Insert(~i, o); return true; }
		public override bool remove(object o) { int i = find(o); if (i < 0) return false; sorted.RemoveAt(i); return true; }
		public override bool contains(object o) => find(o) >= 0;
		public override void clear() => sorted.Clear();
	}

	public static class Collections
	{
		/// <summary>
		/// This is a mutable HashSet, so add succeeds on it, whereas Java's EMPTY_SET throws
		/// UnsupportedOperationException.
		/// </summary>
		public static readonly Set EMPTY_SET = new HashSet();
	}

	internal sealed class NullSafe : IEqualityComparer<object>
	{
		internal static readonly object NULL = new object();
		internal static bool eq(object a, object b) => a == null ? b == null : a.Equals(b);
		public new bool Equals(object a, object b) => eq(a, b);
		public int GetHashCode(object o) => o == null ? 0 : o.GetHashCode();
	}

	internal sealed class Entry : Map.Entry
	{
		private readonly HashMap map;
		private readonly object key;
		internal Entry(HashMap map, object key) { this.map = map; this.key = key; }
		public object getKey() => key;
		public object getValue() => map.get(key);
		public object setValue(object value) => map.put(key, value);
		public override bool Equals(object o) => o is Map.Entry e && NullSafe.eq(key, e.getKey()) && NullSafe.eq(getValue(), e.getValue());
		public override int GetHashCode() => (key == null ? 0 : key.GetHashCode()) ^ (getValue()?.GetHashCode() ?? 0);
		public override string ToString() => com.ms.vjsharp.lang.StringImpl.valueOf(key) + "=" + com.ms.vjsharp.lang.StringImpl.valueOf(getValue());
	}

	/// <summary>A live view of a map's keys, values or entries (removal goes through to the map).</summary>
	internal sealed class MapView : AbstractCollection, Set
	{
		private readonly HashMap map;
		private readonly int kind;
		internal MapView(HashMap map, int kind) { this.map = map; this.kind = kind; }
		internal override IList<object> items
		{
			get
			{
				var l = new List<object>(map.keysInOrder);
				if (kind == 1) for (int i = 0; i < l.Count; i++) l[i] = map.get(l[i]);
				if (kind == 2) for (int i = 0; i < l.Count; i++) l[i] = new Entry(map, l[i]);
				return l;
			}
		}
		public override int size() => map.size();
		/// <summary>
		/// Throws .NET NotSupportedException; Java's key, value and entry views throw
		/// UnsupportedOperationException here.
		/// </summary>
		public override bool add(object o) => throw new global::System.NotSupportedException();
		public override bool remove(object o)
		{
			if (kind == 0) { bool had = map.containsKey(o); map.remove(o); return had; }
			foreach (object k in map.keysInOrder) if (NullSafe.eq(kind == 1 ? map.get(k) : new Entry(map, k), o)) { map.remove(k); return true; }
			return false;
		}
		public override void clear() => map.clear();
		public override Iterator iterator() => new ListCursor(items, kind == 2 ? (Action<object>)(e => map.remove(((Map.Entry)e).getKey())) : x => remove(x));
	}

	/// <summary>Hash map that keeps insertion order; null keys and values allowed.</summary>
	public class HashMap : Map
	{
		private readonly Dictionary<object, object> map = new Dictionary<object, object>(new NullSafe());
		private readonly List<object> order = new List<object>();
		internal IEnumerable<object> keysInOrder => order.ConvertAll(k => k == NullSafe.NULL ? null : k);
		private static object wrap(object k) => k ?? NullSafe.NULL;
		public HashMap() { }
		/// <summary>
		/// The capacity is ignored, so a negative one is accepted, whereas Java's HashMap throws
		/// IllegalArgumentException for it.
		/// </summary>
		public HashMap(int capacity) { }
		public HashMap(Map m) { putAll(m); }
		internal virtual void check(object key, object value) { }
		public virtual int size() => map.Count;
		public virtual bool isEmpty() => map.Count == 0;
		public virtual object get(object key) { check(key, ""); object v; return map.TryGetValue(wrap(key), out v) ? v : null; }
		public virtual object put(object key, object value)
		{
			check(key, value);
			object k = wrap(key), old;
			if (map.TryGetValue(k, out old)) { map[k] = value; return old; }
			map[k] = value; order.Add(k);
			return null;
		}
		public virtual object remove(object key)
		{
			check(key, "");
			object k = wrap(key), old;
			if (!map.TryGetValue(k, out old)) return null;
			map.Remove(k); order.RemoveAt(AbstractCollection.indexIn(order, k));
			return old;
		}
		public virtual bool containsKey(object key) { check(key, ""); return map.ContainsKey(wrap(key)); }
		internal bool containsValue(object value) { foreach (object v in map.Values) if (NullSafe.eq(value, v)) return true; return false; }
		public virtual void clear() { map.Clear(); order.Clear(); }
		public virtual Set keySet() => new MapView(this, 0);
		public virtual Collection values() => new MapView(this, 1);
		public virtual Set entrySet() => new MapView(this, 2);
		internal void putAll(Map m) { for (Iterator i = m.entrySet().iterator(); i.hasNext();) { var e = (Map.Entry)i.next(); put(e.getKey(), e.getValue()); } }
		public override string ToString() { var s = entrySet().ToString(); return "{" + s.Substring(1, s.Length - 2) + "}"; }
	}

	/// <summary>Java's Hashtable: like HashMap but refuses null keys and values.</summary>
	public class Hashtable : HashMap
	{
		public Hashtable() { }
		public Hashtable(int capacity) { }
		internal override void check(object key, object value) { if (key == null || value == null) throw new NullPointerException(); }
		public virtual Enumeration keys() => new ListCursor(new List<object>(keysInOrder), null);
		public virtual Enumeration elements() => new ListCursor(((MapView)values()).items, null);
		/// <summary>Java's Hashtable.contains tests the values.</summary>
		public virtual bool contains(object value) { if (value == null) throw new NullPointerException(); return containsValue(value); }
		/// <summary>
		/// The clone shares its dictionary and order list with this table, so a put on either shows
		/// in both; Java's Hashtable.clone builds a new table.
		/// </summary>
		public virtual object MemberwiseClone() => base.MemberwiseClone();
	}

	public class Properties : Hashtable
	{
		public virtual string getProperty(string key) => get(key) as string;
		public virtual string getProperty(string key, string def) => getProperty(key) ?? def;
		/// <summary>Reads key=value / key:value lines (ISO-8859-1, # and ! comments, backslash continuations and escapes).</summary>
		public virtual void load(java.io.InputStream input)
		{
			var r = new java.io.BufferedReader(new java.io.InputStreamReader(input, "ISO-8859-1"));
			string line;
			while ((line = r.readLine()) != null)
			{
				line = line.TrimStart(' ', '\t', '\f');
				if (line.Length == 0 || line[0] == '#' || line[0] == '!') continue;
				while (endsWithContinuation(line)) { string next = r.readLine(); line = line.Substring(0, line.Length - 1) + (next ?? "").TrimStart(' ', '\t', '\f'); }
				int i = 0;
				var key = new System.Text.StringBuilder();
				for (; i < line.Length && "=: \t\f".IndexOf(line[i]) < 0; i++) key.Append(line[i] == '\\' && i + 1 < line.Length ? unescape(line, ref i) : line[i]);
				while (i < line.Length && " \t\f".IndexOf(line[i]) >= 0) i++;
				if (i < line.Length && (line[i] == '=' || line[i] == ':')) i++;
				while (i < line.Length && " \t\f".IndexOf(line[i]) >= 0) i++;
				var value = new System.Text.StringBuilder();
				for (; i < line.Length; i++) value.Append(line[i] == '\\' && i + 1 < line.Length ? unescape(line, ref i) : line[i]);
				put(key.ToString(), value.ToString());
			}
		}
		private static bool endsWithContinuation(string s) { int n = 0; for (int i = s.Length - 1; i >= 0 && s[i] == '\\'; i--) n++; return n % 2 == 1; }
		private static char unescape(string s, ref int i)
		{
			char c = s[++i];
			switch (c)
			{
				case 't': return '\t';
				case 'n': return '\n';
				case 'r': return '\r';
				case 'f': return '\f';
				case 'u': if (i + 4 < s.Length) { i += 4; return (char)Convert.ToInt32(s.Substring(i - 3, 4), 16); } return c;
				default: return c;
			}
		}
	}

	public class StringTokenizer : Enumeration
	{
		private readonly string str;
		private string delims;
		private readonly bool returnDelims;
		private int pos;
		public StringTokenizer(string str) : this(str, " \t\n\r\f", false) { }
		public StringTokenizer(string str, string delim) : this(str, delim, false) { }
		public StringTokenizer(string str, string delim, bool returnDelims) { this.str = str; delims = delim; this.returnDelims = returnDelims; }
		private bool isDelim(char c) => delims.IndexOf(c) >= 0;
		private int skip(int p) { if (!returnDelims) while (p < str.Length && isDelim(str[p])) p++; return p; }
		private int scan(int p)
		{
			if (p < str.Length && returnDelims && isDelim(str[p])) return p + 1;
			while (p < str.Length && !isDelim(str[p])) p++;
			return p;
		}
		public bool hasMoreTokens() => skip(pos) < str.Length;
		public string nextToken()
		{
			pos = skip(pos);
			if (pos >= str.Length) throw new NoSuchElementException();
			int start = pos;
			pos = scan(pos);
			return str.Substring(start, pos - start);
		}
		public string nextToken(string delim) { delims = delim; return nextToken(); }
		public int countTokens() { int n = 0; for (int p = skip(pos); p < str.Length; p = skip(scan(p))) n++; return n; }
		public bool hasMoreElements() => hasMoreTokens();
		public object nextElement() => nextToken();
	}

	/// <summary>java.util.Date: milliseconds since 1970 UTC; the field getters use local time.</summary>
	public class Date : Comparable
	{
		private long time;
		public Date() : this(java.lang.System.currentTimeMillis()) { }
		public Date(long time) { this.time = time; }
		public Date(int year, int month, int date, int hrs, int min, int sec)
		{
			var d = new DateTime(1900 + year, 1, 1, 0, 0, 0, DateTimeKind.Local).AddMonths(month).AddDays(date - 1).AddHours(hrs).AddMinutes(min).AddSeconds(sec);
			time = toMillis(d.ToUniversalTime());
		}
		internal static long toMillis(DateTime utc) => (utc.Ticks - 621355968000000000L) / 10000;
		internal static DateTime toUtc(long millis) => new DateTime(millis * 10000 + 621355968000000000L, DateTimeKind.Utc);
		private DateTime local => toUtc(time).ToLocalTime();
		public virtual long getTime() => time;
		public virtual void setTime(long t) { time = t; }
		public virtual int getYear() => local.Year - 1900;
		public virtual int getMonth() => local.Month - 1;
		public virtual int getDate() => local.Day;
		public virtual int getHours() => local.Hour;
		public virtual int getMinutes() => local.Minute;
		public virtual int getSeconds() => local.Second;
		public virtual bool before(Date d) => time < d.time;
		public virtual bool after(Date d) => time > d.time;
		public int compareTo(object o) => time.CompareTo(((Date)o).time);
		public override bool Equals(object o) => o is Date d && d.time == time;
		public override int GetHashCode() => (int)(time ^ (long)((ulong)time >> 32));
		public override string ToString() => new java.text.SimpleDateFormat("EEE MMM dd HH:mm:ss zzz yyyy").format(this);
	}

	/// <summary>java.util.TimeZone over TimeZoneInfo; ids GMT, UTC and GMT+hh:mm are understood.</summary>
	public class TimeZone
	{
		internal readonly TimeZoneInfo info;
		private readonly string id;
		private TimeZone(TimeZoneInfo info, string id) { this.info = info; this.id = id; }
		internal static TimeZone getDefault() => new TimeZone(TimeZoneInfo.Local, TimeZoneInfo.Local.Id);
		public static TimeZone getTimeZone(string id)
		{
			if (id == "GMT" || id == "UTC") return new TimeZone(TimeZoneInfo.Utc, id);
			if (id.StartsWith("GMT") && id.Length > 4 && (id[3] == '+' || id[3] == '-'))
			{
				string[] hm = id.Substring(4).Split(':');
				int h, m = 0;
				if (int.TryParse(hm[0], out h) && (hm.Length == 1 || int.TryParse(hm[1], out m)))
				{
					var off = new TimeSpan(h, m, 0);
					return new TimeZone(TimeZoneInfo.CreateCustomTimeZone(id, id[3] == '-' ? off.Negate() : off, id, id), id);
				}
			}
			try { return new TimeZone(TimeZoneInfo.FindSystemTimeZoneById(id), id); }
			catch (global::System.Exception) { return new TimeZone(TimeZoneInfo.Utc, "GMT"); }
		}
		internal string abbreviation(DateTime utc)
		{
			var off = info.GetUtcOffset(utc);
			if (off == TimeSpan.Zero) return "GMT";
			// System zones print as GMT offsets here too, where Java gives short names such as
			// EST.
			return "GMT" + (off < TimeSpan.Zero ? "-" : "+") + off.Duration().ToString("hh\\:mm");
		}
	}

	public abstract class Calendar
	{
		public const int YEAR = 1, MONTH = 2, DATE = 5, HOUR_OF_DAY = 11, MINUTE = 12, SECOND = 13, MILLISECOND = 14;
		protected long time;
		protected TimeZone zone = TimeZone.getDefault();
		public static Calendar getInstance() => new GregorianCalendar();
		public Date getTime() => new Date(time);
		public void setTime(Date d) { time = d.getTime(); }
		public void setTimeZone(TimeZone z) { zone = z; }
		private DateTime local => TimeZoneInfo.ConvertTimeFromUtc(Date.toUtc(time), zone.info);
		public int get(int field)
		{
			DateTime d = local;
			switch (field)
			{
				case YEAR: return d.Year;
				case MONTH: return d.Month - 1;
				case DATE: return d.Day;
				case HOUR_OF_DAY: return d.Hour;
				case MINUTE: return d.Minute;
				case SECOND: return d.Second;
				case MILLISECOND: return d.Millisecond;
				// Only the seven listed fields can be read; Java also answers fields such as
				// DAY_OF_WEEK.
				default: throw new ArrayIndexOutOfBoundsException(field.ToString());
			}
		}
		/// <summary>Lenient as in Java: out-of-range values roll into the next larger field.</summary>
		public void set(int field, int value)
		{
			DateTime d = local;
			int y = d.Year, mo = d.Month - 1, day = d.Day, h = d.Hour, mi = d.Minute, s = d.Second, ms = d.Millisecond;
			switch (field)
			{
				case YEAR: y = value; break;
				case MONTH: mo = value; break;
				case DATE: day = value; break;
				case HOUR_OF_DAY: h = value; break;
				case MINUTE: mi = value; break;
				case SECOND: s = value; break;
				case MILLISECOND: ms = value; break;
				default: throw new IllegalArgumentException("field " + field);
			}
			setLocal(y, mo, day, h, mi, s, ms);
		}
		public void set(int year, int month, int date, int hour, int minute, int second) => setLocal(year, month, date, hour, minute, second, get(MILLISECOND));
		protected void setLocal(int y, int mo, int day, int h, int mi, int s, int ms)
		{
			var d = new DateTime(y, 1, 1, 0, 0, 0, DateTimeKind.Unspecified).AddMonths(mo).AddDays(day - 1).AddHours(h).AddMinutes(mi).AddSeconds(s).AddMilliseconds(ms);
			time = Date.toMillis(TimeZoneInfo.ConvertTimeToUtc(d, zone.info));
		}
	}

	public class GregorianCalendar : Calendar
	{
		public GregorianCalendar() { time = java.lang.System.currentTimeMillis(); }
	}
}
