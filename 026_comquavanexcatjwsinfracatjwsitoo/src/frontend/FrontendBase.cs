namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
/// <summary> Base class for all frontends
/// </summary>
[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/frontend/IFrontend;")]
public abstract class FrontendBase : IFrontend
{
    // specification of this frontend, contained all options, class name etc.
    [com.ms.vjsharp.cor.JavaFlags(0)]
    public FrontendSpec _spec;
    /// <summary> Parse the inputs of this frontend into a model.</summary>
    /// <param name="inputs">
    /// the inputs files of this compiler.
    /// </param>
    /// <returns> the parsed result
    /// @exception FrontendException if parsing could not be completed.
    /// </returns>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
    public abstract com.quavanex.catjwsinfra.catjwsitools.model.IModel parse(System.String[] inputs);
    /// <summary> Set the options for this frontend.</summary>
    /// <param name="options">
    /// a Map whose keys are option names, and whose values are option values.
    /// </param>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
    public abstract void  setOptions(global::java.util.Map options);

    /// <summary>
    /// Every concrete frontend must supply its spec at construction. The stored reference is not
    /// copied, so later changes to the spec are seen here.
    /// </summary>
    public FrontendBase(FrontendSpec spec)
    {
        _spec = spec;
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
        return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
    }
}
}
