namespace com.quavanex.catjwsinfra.catjwsitools.model
{
/// <summary> Model of a method </summary>
[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/model/IModelElement;")]
[com.ms.vjsharp.cor.JavaInterface]
public interface IMethod : IModelElement
{
    /// <summary>
    /// Returns the parameters in the order the traversal visits them; the return parameter is
    /// obtained separately through getReturnParameter.
    /// </summary>
    java.util.List getParameters();
    
    /// <summary> Returns the return parameter of this method. </summary>
    /// <returns> IParameter </returns>
    com.quavanex.catjwsinfra.catjwsitools.model.IParameter getReturnParameter();
    
    /// <summary> Return the interface wich this method belongs. </summary>
    /// <returns> IInterface </returns>
    com.quavanex.catjwsinfra.catjwsitools.model.IInterface getInterface();
    
    /// <summary> Get the value of the SoapActionURI parameter for the soap binding </summary>
    /// <returns> the value of the SoapActionURI parameter </returns>
    string getSoapAction();
    
    /// <summary> Return the binding style for this service. </summary>
    /// <returns> STYLE </returns>
    com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style getStyle();
    
    /// <summary> Return the set of all exceptions thrown by this method </summary>
    /// <returns> set of exceptions </returns>
    java.util.Set getExceptions();
    
    /// <summary> Style of communication used
    /// </summary>
    [com.ms.vjsharp.cor.JavaFlags(41)]
    public class Style
    {
        /// <summary>
        /// The two styles are singletons, so callers may compare them by reference; valueOf only
        /// ever hands back one of these two instances.
        /// </summary>
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style DOCUMENT = new com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style("document");
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style RPC = new com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style("rpc");
        string _value;
        
        private Style(string value)
        {
            _value = value;
        }
        public virtual string getValue()
        {
            return _value;
        }
        public override string ToString()
        {
            return _value;
        }
        /// <summary>
        /// Matches the exact, case-sensitive wire value of one of the two styles. Any other string,
        /// including null, ends in IllegalArgumentException and never yields a new Style.
        /// </summary>
        public static com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style valueOf(string value)
        {
            if (com.ms.vjsharp.lang.StringImpl.equals(value, com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style.DOCUMENT._value))
                return com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style.DOCUMENT;
            else if (com.ms.vjsharp.lang.StringImpl.equals(value, com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style.RPC._value))
                return com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style.RPC;
            throw new java.lang.IllegalArgumentException(new java.lang.StringBuffer().append("Unknown style: ").append(value).ToString());
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public virtual object MemberwiseClone()
        {
            // This call runs the runtime's cloneability check first, so the clone is refused
            // because Style does not implement Cloneable.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
}
