/*
 * Describes one credential field: its name, type, validator, default value, and whether it is a
 * password or a hidden field. It writes these as a single XML element, which SSOCredential embeds
 * in its own XML and later parses back into a new descriptor.
 */
using System;
using System.Runtime.InteropServices;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

namespace com.quavanex.plmsecssobase
{
	
	
	[System.Runtime.InteropServices.Guid("9e1d6395-be51-474b-ba53-0e8bca8efb76")] public class SSOCredentialDescriptor
	{
		
		/// <summary>
		/// Both boolean flags are false until they are set.
		/// </summary>
		private bool _HiddenState;
		
		private System.String _Name;
		
		private bool _PasswordState;
		
		private System.String _Type;
		
		private System.String _Validator;
		
		/// <summary>
		/// Starts as an empty string. ToString does not write it, so after a write-and-read through
		/// SSOCredential it comes back empty, whatever value it held before.
		/// </summary>
		private System.String _defaultValue;
		
		public SSOCredentialDescriptor()
		{
			_defaultValue = "";
		}
		
		public virtual bool getHiddenState()
		{
			return _HiddenState;
		}
		public virtual void setHiddenState(bool iValue)
		{
			_HiddenState = iValue;
		}
		
		public virtual System.String getName()
		{
			return _Name;
		}
		public virtual void setName(System.String iValue)
		{
			_Name = iValue;
		}
		
		public virtual bool getPasswordState()
		{
			return _PasswordState;
		}
		public virtual void setPasswordState(bool iValue)
		{
			_PasswordState = iValue;
		}
		
		public virtual System.String getType()
		{
			return _Type;
		}
		public virtual void setType(System.String iValue)
		{
			_Type = iValue;
		}
		
		public virtual System.String getDefaultValue()
		{
			return _defaultValue;
		}
		public virtual void setDefaultValue(System.String iValue)
		{
			_defaultValue = iValue;
		}
		
		public virtual System.String getValidator()
		{
			return _Validator;
		}
		public virtual void setValidator(System.String iValue)
		{
			_Validator = iValue;
		}
		
		public override System.String ToString()
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			
			
			// Written as a self-closing element with the flags as "true" or "false", matching what
			// SSOCredential.readFromXMLNode parses; the other values are escaped for XML.
			sb.append("<SSOCredentialDescriptor name=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getName()) + "\" " + "type=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getType()) + "\" " + "validator=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getValidator()) + "\" " + "passwordState=\"" + (getPasswordState() ? "true" : "false") + "\" " + "hiddenState=\"" + (getHiddenState() ? "true" : "false") + "\"/>");
			
			return sb.ToString();
		}
		
		[com.ms.vjsharp.cor.JavaFlags(0x408005)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			// Returns a shallow copy whose fields refer to the same string objects as the
			// original.
			return base.MemberwiseClone();
		}
	}
}
