/*
 * Holds what the parser pulls out of one Javadoc comment: the joined description text, a CAA
 * level, name-keyed maps for @param, @replica and @throws entries, an IID, and a list of other
 * comments. The parser fills it through the setters and adders, and callers then read it back
 * through the getters. The three maps and the list are created empty in the constructor, so their
 * getters never return null. Description and IID stay null until they are set. Each adder rejects
 * a second entry for a name that is already present, and throws before the map changes.
 */
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	public class CommentResult
	{
		/// <summary>
		/// The trace name is the class's full name plus ".internal". The setters and the three map
		/// adders print their arguments only when this trace is activated.
		/// </summary>
		private static readonly com.quavanex.catjsystem.CATTrace _intTrace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(CommentResult).FullName + ".internal");
		private System.String _description;
		private int _caaLevel;
		private global::java.util.Map _parameterNameToDescription;
		private global::java.util.Map _nameToReplica;
		private global::java.util.Map _exceptionNameToDescription;
		private com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.GUID _iid;
		/// <summary>
		/// Kept in the order addOtherComment is called. Unlike the maps, this list accepts repeated
		/// entries.
		/// </summary>
		private global::java.util.List _otherComments;
		public CommentResult()
		{
			// Stays CAA_INTERNAL until setCaaLevel is called. A later call overwrites an earlier one.
			_caaLevel = com.quavanex.catjwsinfra.catjwsitools.model.IModelElement_Fields.CAA_INTERNAL;
			_otherComments = new global::java.util.ArrayList();
			_parameterNameToDescription = new global::java.util.HashMap();
			_nameToReplica = new global::java.util.HashMap();
			_exceptionNameToDescription = new global::java.util.HashMap();
		}
		
		public virtual System.String getDescription()
		{
			return _description;
		}
		
		public virtual int getCaaLevel()
		{
			return _caaLevel;
		}
		
		/// <summary>
		/// Returns the field itself rather than a copy, so changes a caller makes to the map show
		/// up in this result.
		/// </summary>
		public virtual global::java.util.Map getParametersDescription()
		{
			return _parameterNameToDescription;
		}
		
		public virtual global::java.util.Map getReplicas()
		{
			return _nameToReplica;
		}
		
		public virtual global::java.util.Map getExceptionsDescription()
		{
			return _exceptionNameToDescription;
		}
		
		public virtual com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.GUID getIid()
		{
			return _iid;
		}
		
		public virtual global::java.util.List getOtherComments()
		{
			return _otherComments;
		}
		
		/// <summary>
		/// Puts each part on its own line. The maps and the list print through their own toString,
		/// and a null description or IID concatenates as an empty value.
		/// </summary>
		public override System.String ToString()
		{
			return "[description: " + _description + "\ncaaLevel: " + _caaLevel + "\nparameters: " + _parameterNameToDescription + "\nreplicas: " + _nameToReplica + "\nexceptions: " + _exceptionNameToDescription + "\niid: " + _iid + "\notherComments: " + _otherComments + "]";
		}
		
		[JavaFlags(0)]
		public virtual void  setDescription(System.String description)
		{
			if (_intTrace.isActivated())
				_intTrace.println("setDescription(" + description + ")");
			_description = description;
		}
		
		[JavaFlags(0)]
		public virtual void  setCaaLevel(int caaLevel)
		{
			if (_intTrace.isActivated())
				_intTrace.println("setCaaLevel(" + caaLevel + ")");
			_caaLevel = caaLevel;
		}
		
		[JavaFlags(0)]
		public virtual void  addParameterDescription(System.String parameterName, System.String description)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addParameterDescription(" + parameterName + "," + description + ")");
			// The first description for a name wins. For two "@param x" tags, the second call
			// throws IllegalArgumentException and the first text stays in the map.
			if (_parameterNameToDescription.containsKey(parameterName))
			{
				throw new global::java.lang.IllegalArgumentException("A javadoc @param tag has already been specified for parameter " + parameterName);
			}
			_parameterNameToDescription.put(parameterName, description);
		}
		
		[JavaFlags(0)]
		public virtual void  addReplica(System.String parameterName, javax.xml.@namespace.QName replica)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addReplica(" + parameterName + "," + replica + ")");
			// Replicas are stored in a separate map from the parameter descriptions, so one
			// parameter can have both a @param and a @replica entry.
			if (_nameToReplica.containsKey(parameterName))
			{
				throw new global::java.lang.IllegalArgumentException("A javadoc @replica tag has already been specified for parameter " + parameterName);
			}
			_nameToReplica.put(parameterName, replica);
		}
		
		[JavaFlags(0)]
		public virtual void  addExceptionDescription(System.String exceptionName, System.String description)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addExceptionDescription(" + exceptionName + "," + description + ")");
			if (_exceptionNameToDescription.containsKey(exceptionName))
			{
				throw new global::java.lang.IllegalArgumentException("A javadoc @throws tag has already been specified for exception " + exceptionName);
			}
			_exceptionNameToDescription.put(exceptionName, description);
		}
		
		[JavaFlags(0)]
		public virtual void  setIid(com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.GUID iid)
		{
			_iid = iid;
		}
		
		[JavaFlags(0)]
		public virtual void  addOtherComment(System.String comment)
		{
			_otherComments.add(comment);
		}
		
		[JavaThrownExceptions( "1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(0x408005)]
		public virtual System.Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
