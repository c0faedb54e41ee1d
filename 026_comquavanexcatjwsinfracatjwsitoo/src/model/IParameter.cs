namespace com.quavanex.catjwsinfra.catjwsitools.model
{
/// <summary> Model of a parameter </summary>
[com.ms.vjsharp.cor.JavaInterface]
[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/model/IModelElement;")]
public interface IParameter : IModelElement
{
    /// <summary> Get the type of the parameter </summary>
    /// <returns> type </returns>
    com.quavanex.catjwsinfra.catjwsitools.model.IType getType();
    
    /// <summary> Get the set of directions of this parameter Direction are IN, OUT
    /// </summary>
    /// <returns> set of directions </returns>
    java.util.Set getDirections();
    
    /// <summary> Return the use of the parameter If direction is IN Use can be LITERAL, ENCODED If direction is OUT Use can be LITERAL
    /// </summary>
    com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Use getUse(com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction direction);
    
    /// <summary> Get the url of the encoding schema to use </summary>
    /// <param name="direction">
    /// the direction which need the encoding style. </param>
    /// <returns>
    /// the url of the encoding schema ("" if there is none). </returns>
    /// <exception cref="IllegalArgumentException"> if direction is not supported by Encoding </exception>
    /// <seealso cref="catjwsmodel.IParameter.Direction"> </seealso>
    string getEncoding(com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction direction);
    
    /// <summary> Return whether the parameter is marshaled in the header or not</summary>
    /// <param name="direction">
    /// the direction which need the header style.
    /// Direction are IN, OUT
    /// </param>
    /// <returns> true if parameter must be marshaled in the header </returns>
    /// <seealso cref="catjwsmodel.IParameter.Direction"> </seealso>
    /// <seealso cref="catjwsmodel.IParameter.IN"> </seealso>
    /// <seealso cref="catjwsmodel.IParameter.OUT"> </seealso>
    bool marshalInHeader(com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction direction);
    
    /// <summary> Get the namespace of the element to marshal (used only if document style is used)
    /// </summary>
    /// <param name="direction">
    /// the direction which need namespace (Direction.IN, Direction.OUT). </param>
    /// <returns>
    /// the namespace (null if there is none). </returns>
    /// <exception cref="IllegalArgumentException"> if direction is not supported by namespace </exception>
    /// <seealso cref="catjwsmodel.IParameter.Direction"> </seealso>
    string getNamespace(com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction direction);
    
    /// <summary> Return the method that owns this parameter </summary>
    /// <returns> method </returns>
    com.quavanex.catjwsinfra.catjwsitools.model.IMethod getMethod();
    
    /// <summary> * IN/OUT ParameterDirection.
    /// ***************************************************************************
    /// </summary>
    [com.ms.vjsharp.cor.JavaInterfaces("1;java/lang/Comparable;")]
    [com.ms.vjsharp.cor.JavaFlags(41)]
    public class Direction : java.lang.Comparable
    {
        /// <summary>
        /// Equality and hashing depend on _name alone, so two Direction objects with the same name
        /// are equal even if their _intValue differs.
        /// </summary>
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction IN = new com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction("in", 0);
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction OUT = new com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction("out", 1);
        string _name;
        int _intValue;
        
        /// <summary>
        /// The constructor is private, which confines instances to IN and OUT. getUse, getEncoding,
        /// marshalInHeader and getNamespace all take one of these two as their key.
        /// </summary>
        private Direction(string name, int intValue)
        {
            _name = name;
            _intValue = intValue;
        }
        public virtual string getName()
        {
            return _name;
        }
        public virtual int getIntValue()
        {
            return _intValue;
        }
        /// <summary>
        /// Compares by name, not by reference, so it stays consistent with GetHashCode, which
        /// hashes the same string.
        /// </summary>
        public override bool Equals(object @object)
        {
            if (@object is com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction)
                return com.ms.vjsharp.lang.StringImpl.equals(_name, ((com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction) @object)._name);
            return false;
        }
        public override int GetHashCode()
        {
            return com.ms.vjsharp.lang.StringImpl.hashCode(_name);
        }
        public override string ToString()
        {
            return _name;
        }
        /// <summary>
        /// Orders directions alphabetically by name, not by _intValue. For example, "IN" sorts
        /// before "OUT". Passing an object that is not a Direction throws InvalidCastException, and
        /// passing null fails when getName is called on it.
        /// </summary>
        public virtual int compareTo(object o)
        {
            com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction c = (com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Direction) o;
            return com.ms.vjsharp.lang.StringImpl.compareTo(getName(), c.getName());
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public virtual object MemberwiseClone()
        {
            // Runs the runtime's cloneability check first. Direction does not implement Cloneable,
            // so the clone is refused.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
    
    /// <summary> * LITERAL/ENCODED ParameterUse.
    /// *********************************************************
    /// **********************
    /// </summary>
    [com.ms.vjsharp.cor.JavaFlags(41)]
    public class Use
    {
        /// <summary>
        /// The two uses are singletons and Use does not override Equals, so comparison is by
        /// reference. Use has no valueOf either, so these two are its only values.
        /// </summary>
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Use LITERAL = new com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Use("literal");
        public static readonly com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Use ENCODED = new com.quavanex.catjwsinfra.catjwsitools.model.IParameter.Use("encoded");
        string _value;
        
        private Use(string value)
        {
            _value = value;
        }
        public virtual string getValue()
        {
            return _value;
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [com.ms.vjsharp.cor.JavaFlags(4227073)]
        public override string ToString()
        {
            // Use does not print its _value. It gives the default Java-style text built from the
            // class name and hash.
            return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
        }
    }
}
}
