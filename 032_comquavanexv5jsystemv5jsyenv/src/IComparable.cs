/*
 * Declares the two-argument comparison that ArrayUtils.sort adapts for Array.Sort.
 */
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{

[JavaInterface]
public interface IComparable
{
    int compare(object iObj1, object iObj2);
}
}
