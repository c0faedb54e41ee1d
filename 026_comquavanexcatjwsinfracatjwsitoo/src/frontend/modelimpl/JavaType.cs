/*
 * Model extension, under the identifier "java.type", that attaches to a model element a Java type
 * name, the text to use as that type's null value, and an optional GUID. It only stores and
 * returns these values.
 */
using System;
using com.quavanex.catjwsinfra.catjwsitools.frontend;
using com.quavanex.catjwsinfra.catjwsitools.model;
using javax.xml.@namespace;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
    public class JavaType : IModelExtension
    {
        public String _name;
        public String _nullValue;
        public IModelElement _element;

        private GUID _iid;

        public JavaType(String name, String nullValue, IModelElement element)
            : this(name, nullValue, element, null)
        {
        }

        public JavaType(String name, String nullValue, IModelElement element, GUID iid)
        {
            _name = name;
            _nullValue = nullValue;
            _element = element;
            _iid = iid;
        }
      
        public virtual String getName()
        {
            return _name;
        }
        
        public virtual String getNullValue()
        {
             return _nullValue;
        }

        public override String ToString()
        {
            // For example, name "int" and null value "0" give "int(0)".
            return new global::java.lang.StringBuffer().append(_name).append("(").append(_nullValue).append(")").ToString();
        }
        
        public virtual String getExtensionIdentifier()
        {
            return "java.type";
        }

        public virtual IModelElement getModelElement()
        {
            return _element;
        }

        public virtual GUID getIid()
        {
            return _iid;
        }

        public new virtual Object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            // Shallow copy: the clone shares the same model element and GUID objects.
            return base.MemberwiseClone();
        }
    }
}
