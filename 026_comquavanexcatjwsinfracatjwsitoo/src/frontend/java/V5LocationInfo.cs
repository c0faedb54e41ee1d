namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java
{
    using com.quavanex.catjwsinfra.catjwsitools.model;

    /// <summary>
    /// Model extension containing information about the module/framework name
    /// where the interface is implemented.
    /// </summary>
    public class V5LocationInfo : IModelExtension
    {
        public string _moduleName;
        public string _frameworkName;
        public IModelElement _element;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="frameworkName">name for the framework of the input element</param>
        /// <param name="moduleName">name for the module of the input element</param>
        /// <param name="element">model element this extension belongs to</param>
        public V5LocationInfo(string frameworkName, string moduleName, IModelElement element)
        {
            // Either name may be null when the source location could not be found.
            this._frameworkName = frameworkName;
            this._moduleName = moduleName;
            this._element = element;
        }
        
        /// <summary>
        /// Return the module name for this element
        /// </summary>
        /// <returns>name for the module or null</returns>
        public virtual string getModuleName()
        {
            return this._moduleName;
        }

        /// <summary>
        /// Return the framework name for this element
        /// </summary>
        /// <returns>name for the framework or null</returns>
        public virtual string getFrameworkName()
        {
            return this._frameworkName;
        }

        /// <summary>
        /// Returns the location as framework/module
        /// </summary>
        /// <returns>framework and module names separated by a slash</returns>
        public override string ToString()
        {
            // A null framework name is appended as "null", the same way as a null module name.
            global::java.lang.StringBuffer buf = new global::java.lang.StringBuffer();
            buf.append(this._frameworkName);
            if (buf != null)
            {
                buf.append("/");
                // For example framework "MyFw" and module "PublicInterfaces" give
                // "MyFw/PublicInterfaces".
                buf.append(this._moduleName);
            }
            return buf.ToString();
        }

        /// <summary>
        /// Method returning the extension identifier
        /// </summary>
        /// <returns>the extension identifier</returns>
        public virtual string getExtensionIdentifier()
        {
            // Must match the key used by addExtension in JavaFrontend.
            return "java.v5location";
        }
        
        /// <summary>
        /// Returns the model element this extension belongs to
        /// </summary>
        /// <returns>the model element</returns>
        public virtual IModelElement getModelElement()
        {
        return this._element;
        }
        
        /// <summary>
        /// Clones this extension
        /// </summary>
        /// <returns>the copy of this extension</returns>
        public new virtual object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            // This is a shallow copy, so the copy still refers to the same model element.
            return base.MemberwiseClone();
        }
    } //class
} //namespace
