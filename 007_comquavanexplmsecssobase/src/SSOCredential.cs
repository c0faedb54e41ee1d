/*
 * Holds one SSO credential record (application ID, application type, name, value, owner and an
 * optional descriptor) and converts it to and from XML text. ToString writes one SSOCredential
 * element, with the descriptor's own element as a child ahead of the escaped value, and
 * writeArrayOfSSOCredentialAsXml wraps several such elements in an ArrayOfSSOCredential root.
 * readFromString and readArrayOfSSOCredentialFromXML parse text into a CATXMLNode tree and pass
 * each SSOCredential node to readFromXMLNode, which rebuilds the fields and the descriptor. The
 * setters do no checks, so any field may be null.
 */
using System;
using System.Runtime.InteropServices;
using com.quavanex.plmsecssobase;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

namespace com.quavanex.plmsecssobase
{
	
	
	[System.Runtime.InteropServices.Guid("a4ee41ca-bd98-4e15-ba4e-dbb57036467b")] public class SSOCredential
	{
		
		private System.String _CredentialApplicationID;
		
		private System.String _CredentialApplicationType;
		
		private System.String _CredentialName;
		
		private System.String _CredentialValue;
		
		/// <summary>
		/// Optional: when it is null, ToString writes no descriptor child, and readFromXMLNode sets
		/// it only if it finds an SSOCredentialDescriptor child.
		/// </summary>
		private SSOCredentialDescriptor _Descriptor;
		
		private System.String _Owner;
		
		public SSOCredential()
		{
		}
		
		public virtual System.String getCredentialApplicationID()
		{
			return _CredentialApplicationID;
		}
		public virtual void setCredentialApplicationID(System.String iValue)
		{
			_CredentialApplicationID = iValue;
		}
		
		public virtual System.String getCredentialApplicationType()
		{
			return _CredentialApplicationType;
		}
		public virtual void setCredentialApplicationType(System.String iValue)
		{
			_CredentialApplicationType = iValue;
		}
		
		public virtual System.String getCredentialName()
		{
			return _CredentialName;
		}
		public virtual void setCredentialName(System.String iValue)
		{
			_CredentialName = iValue;
		}
		
		public virtual System.String getCredentialValue()
		{
			return _CredentialValue;
		}
		public virtual void setCredentialValue(System.String iValue)
		{
			_CredentialValue = iValue;
		}
		
		public virtual SSOCredentialDescriptor getDescriptor()
		{
			return _Descriptor;
		}
		public virtual void setDescriptor(SSOCredentialDescriptor iValue)
		{
			_Descriptor = iValue;
		}
		
		public virtual System.String getOwner()
		{
			return _Owner;
		}
		public virtual void setOwner(System.String iValue)
		{
			_Owner = iValue;
		}
		
		public override System.String ToString()
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			
			
			// Attribute values and the credential value are escaped for XML before being
			// written; a null value is written as the text "null".
			sb.append("<SSOCredential name=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getCredentialName()) + "\" " + "applicationType=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getCredentialApplicationType()) + "\" " + "applicationID=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getCredentialApplicationID()) + "\" " + "owner=\"" + com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getOwner()) + "\">");
			
			// The descriptor element is written before the value, so the value becomes element
			// text after the child, and readFromXMLNode reads it back through getContent.
			SSOCredentialDescriptor d = getDescriptor();
			
			if (d != null)
				sb.append(getDescriptor().ToString());
			sb.append(com.quavanex.catjsystem.catjsyxmlparser.Util.encodeAttributeValue(getCredentialValue()));
			sb.append("</SSOCredential>");
			
			return sb.ToString();
		}

		/// <summary>
		/// Return a string representation of the specified array (such as SSOServerApplicationManager.
		/// retrieveServerApplicationCredential ()), suitable to be read again by readArrayOfSSOCredentialFromXML()
		/// </summary>
		public static System.String writeArrayOfSSOCredentialAsXml(SSOCredential[] array)
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			
			
			sb.append("<ArrayOfSSOCredential>");
			
			// Each credential goes on its own line after a newline. A null array or a null element
			// throws here, and an empty array gives just the opening and closing root tags.
			for (int i = 0; i < array.Length; i++)
				sb.append("\n" + array[i].ToString());
			
			sb.append("</ArrayOfSSOCredential>");
			
			return sb.ToString();
		}

		/// <summary>
		/// Build an array of SSO Credentials from the string representation written by writeArrayOfSSOCredentialAsXml()
		/// </summary>
		public static SSOCredential[] readArrayOfSSOCredentialFromXML(System.String iCredentialArray)
		{
			java.io.StringReader sr = new java.io.StringReader(iCredentialArray);
			com.quavanex.catjsystem.CATXMLNode root = com.quavanex.catjsystem.CATXMLNode.createNode(sr);
			
			
			java.util.Vector listCredential = new java.util.Vector();
			
			// Any other root tag gives a zero-length array rather than null.
			if (com.ms.vjsharp.lang.StringImpl.equals(root.getTag(), "ArrayOfSSOCredential"))
			{
				java.util.Enumeration e = root.getChildren();
				while (e.hasMoreElements())
				{
					com.quavanex.catjsystem.CATXMLNode node = (com.quavanex.catjsystem.CATXMLNode)e.nextElement();
					
					// A child whose tag is not SSOCredential comes back as null and is still
					// added, so the result can contain null entries.
					SSOCredential cred = readFromXMLNode(node);
					
					listCredential.addElement(cred);
				}
				
				// The Vector keeps the document order, and copying it into a typed array preserves
				// that order.
				int dim = listCredential.size();
				SSOCredential[] array = new SSOCredential[dim];
				for (int i = 0; i < listCredential.size(); i++)
					array[i] = (SSOCredential)listCredential.elementAt(i);
				return array;
			}
			else
			{
				return new SSOCredential[0];
			}
		}

		/// <summary>
		/// Build an SSO Credential from its string representation, as written by ToString()
		/// </summary>
		public static SSOCredential readFromString(System.String iCredential)
		{
			java.io.StringReader sr = new java.io.StringReader(iCredential);
			com.quavanex.catjsystem.CATXMLNode root = com.quavanex.catjsystem.CATXMLNode.createNode(sr);
			// Returns null when the root tag is not SSOCredential.
			SSOCredential cred = readFromXMLNode(root);
			sr.close();
			return cred;
		}

		/// <summary>
		/// Build an SSO Credential from a given XML node with SSOCredential tag
		/// </summary>
		private static SSOCredential readFromXMLNode(com.quavanex.catjsystem.CATXMLNode root)
		{
			// The tag must match exactly, or the method returns null.
			if (com.ms.vjsharp.lang.StringImpl.equals(root.getTag(), "SSOCredential"))
			{
				SSOCredential credential = new SSOCredential();
				
				// Missing attributes default to empty strings, not null.
				credential.setCredentialApplicationID(root.getAttr("applicationID", ""));
				credential.setCredentialApplicationType(root.getAttr("applicationType", ""));
				credential.setCredentialName(root.getAttr("name", ""));
				credential.setCredentialValue(root.getContent());
				credential.setOwner(root.getAttr("owner", ""));
				
				java.util.Enumeration e = root.getChildren();
				while (e.hasMoreElements())
				{
					com.quavanex.catjsystem.CATXMLNode node = (com.quavanex.catjsystem.CATXMLNode)e.nextElement();
					// Children with other tags are skipped. If several descriptors are present,
					// each one replaces the previous one, so only the last is kept.
					if (com.ms.vjsharp.lang.StringImpl.equals(node.getTag(), "SSOCredentialDescriptor"))
					{
						// The default value is not part of the XML, so a rebuilt descriptor keeps
						// the constructor's empty default.
						SSOCredentialDescriptor desc = new SSOCredentialDescriptor();
						desc.setName(node.getAttr("name", ""));
						desc.setType(node.getAttr("type", ""));
						desc.setValidator(node.getAttr("validator", ""));
						// Only the exact text "true" sets a flag. A missing attribute, "TRUE" or
						// any other value reads as false.
						System.String passwordState = node.getAttr("passwordState", "false");
						desc.setPasswordState(com.ms.vjsharp.lang.StringImpl.equals(passwordState, "true"));
						System.String hiddenState = node.getAttr("hiddenState", "false");
						desc.setHiddenState(com.ms.vjsharp.lang.StringImpl.equals(hiddenState, "true"));
						credential.setDescriptor(desc);
					}
				}
				
				return credential;
			}
			else
				return null;
		}
		
		[com.ms.vjsharp.cor.JavaFlags(0x408005)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			// The copy is shallow: the clone and the original share the same
			// SSOCredentialDescriptor instance.
			return base.MemberwiseClone();
		}
	}
}
