namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
/// <summary> This is a definition of a physical frontend
/// </summary>
public class FrontendSpec
{
    // map of options (option name, option value)
    [com.ms.vjsharp.cor.JavaFlags(4)]
    public global::java.util.Map _options;
    // classname to instanciate it
    [com.ms.vjsharp.cor.JavaFlags(4)]
    public System.String _className;
    // frontend description
    [com.ms.vjsharp.cor.JavaFlags(4)]
    public System.String _description;
    // the list of valid options (option name, option desctiption)
    [com.ms.vjsharp.cor.JavaFlags(4)]
    public global::java.util.Map _validOptions;
    // the name of this frontend
    [com.ms.vjsharp.cor.JavaFlags(4)]
    public System.String _name;
    /// <summary>
    /// Only _className and an empty _options map are set here. _name, _description and
    /// _validOptions stay null until assigned from outside.
    /// </summary>
    public FrontendSpec(System.String className)
    {
        _className = className;
        _options = new global::java.util.HashMap();
    }
    
    /// <summary> * Returns the classname to use for the frontend
    /// *********************************************************
    /// **********************
    /// </summary>
    public virtual System.String getClassName()
    {
        return _className;
    }
    /// <summary> Add a parameter, and if the option has more than one occurence (like a
    /// list) it is added as a list.
    /// </summary>
    /// <param name="optionName">
    /// String
    /// </param>
    /// <param name="optionValue">
    /// Object
    /// </param>
    /// <exception cref="FrontendException">
    /// </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
    public virtual void  addOption(System.String optionName, System.Object optionValue)
    {
        // check that the option name is valid for the frontend
        if (_validOptions != null)
        {
            if (!_validOptions.containsKey(optionName))
                throw new FrontendException("Invalid option \"" + optionName + "\"" + " for frontend " + _name);
        }
        // if the option already exists, transform it to a list...
        if (_options.containsKey(optionName))
        {
            System.Object existingValue = _options.get(optionName);
            // If the first value added was itself a List, later values are appended into that
            // caller's list instead of wrapping it in a new one.
            if (existingValue is global::java.util.List)
            {
                ((global::java.util.List) existingValue).add(optionValue);
            }
            else
            {
                global::java.util.List list = new global::java.util.ArrayList();
                list.add(existingValue);
                list.add(optionValue);
                this._options.put(optionName, list);
            }
        }
        else
        {
            _options.put(optionName, optionValue);
        }
    }
    /// <summary> Returns name of the frontend</summary>
    /// <returns> the name of the Frontend
    /// </returns>
    public virtual System.String getName()
    {
        return _name;
    }
    
    /// <summary> Returns all options of the frontend
    /// </summary>
    /// <returns> a Map whose keys are options name, and values "Object"
    /// </returns>
    public virtual global::java.util.Map getOptions()
    {
        return _options;
    }
    
    /// <summary>
    /// Needs _validOptions to be non-null, unlike addOption. With no valid options, it states that
    /// none are supported.
    /// </summary>
    public virtual System.String getUserDescription()
    {
        global::java.lang.StringBuffer buffer;
        buffer = new global::java.lang.StringBuffer();
        buffer.append(_name + " : " + _description);
        if (_validOptions.size() > 0)
        {
            buffer.append("\nSupported options for this frontend are:");
            global::java.util.Iterator iter = _validOptions.entrySet().iterator();
            while (iter.hasNext())
            {
                global::java.util.Map.Entry entry = (global::java.util.Map.Entry)iter.next();
                buffer.append("\n  " + entry.getKey() + " = " + entry.getValue());
            }
        }
        else
        {
            buffer.append("\nThe frontend does not support any options");
        }
        return buffer.ToString();
    }
    
    /// <summary>
    /// Needs _validOptions to be non-null. Option values that are lists are printed with the list's
    /// own toString.
    /// </summary>
    public override System.String ToString()
    {
        global::java.lang.StringBuffer buffer;
        
        global::java.util.Iterator validOptionIter;
        
        global::java.util.Iterator optionIter;
        
        buffer = new global::java.lang.StringBuffer();
        buffer.append("<FrontendSpec");
        buffer.append("\n  name = " + _name);
        buffer.append("\n  classname = " + _className);
        buffer.append("\n  description = " + _description);
        buffer.append("\n  validOptions = ");
        validOptionIter = _validOptions.entrySet().iterator();
        while (validOptionIter.hasNext())
        {
            global::java.util.Map.Entry entry = (global::java.util.Map.Entry)validOptionIter.next();
            buffer.append("\n    " + entry.getKey() + " = " + entry.getValue());
        }
        buffer.append("\n  options = ");
        optionIter = _options.entrySet().iterator();
        while (optionIter.hasNext())
        {
            global::java.util.Map.Entry entry = (global::java.util.Map.Entry)optionIter.next();
            buffer.append("\n    " + entry.getKey() + " = " + entry.getValue());
        }
        buffer.append(">");
        return buffer.ToString();
    }
    
    [com.ms.vjsharp.cor.JavaFlags(4227077)]
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
    public virtual object MemberwiseClone()
    {
        com.ms.vjsharp.lang.ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }
}
}
