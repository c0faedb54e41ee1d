/*
 * Front object for a request/reply tube. It forwards whole byte arrays to a transport class
 * created by reflection. The constructor loads one of two class names: the MU variant when the
 * connection parameters contain a "ServerTokenProvider" entry, otherwise the plain client. It then
 * invokes that class's public constructor, which takes the Hashtable. Any failure to load,
 * construct or cast the class is printed and rethrown as a CATComSidlTubeException with message id
 * "CANTCREATETUBE". Transmit then passes each question to the created object.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com
{
    namespace quavanex
    {
        namespace v5jsystem
        {
            namespace sidltube
            {
                /// <summary>
                /// Tube interface.
                /// </summary>
                [JavaInterfaces("1;com/quavanex/v5jsystem/sidltube/CATIComSidlTube;")]
                public class CATComSidlTube : CATIComSidlTube
                {
                    /// <summary>
                    /// The reflected implementation that Transmit delegates to. It is assigned only
                    /// in the constructor.
                    /// </summary>
                    private CATIComSidlTube _RealTransmitter;

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public static CATIComSidlTube CATComSidlCreateTube(java.util.Hashtable iConnectionParameters) => new CATComSidlTube(iConnectionParameters);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public CATComSidlTube(java.util.Hashtable iConnectionParameters)
                    {
                        java.lang.Class transmitterClass;
                        _RealTransmitter = null;
                        transmitterClass = null;
                        // A null parameter table takes the plain, non-MU path.
                        if (iConnectionParameters != null && iConnectionParameters.@get("ServerTokenProvider") != null)
                        {
                            try
                            {
                                transmitterClass = java.lang.Class.forName("com.quavanex.pprdispatcherjclient.pprdjcsidltube.CATComSidlCORBACltMU");
                            }
                            catch (java.lang.ClassNotFoundException ex)
                            {
                                ex.printStackTrace();
                                throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                            }
                        }
                        else
                        {
                            try
                            {
                                transmitterClass = java.lang.Class.forName("com.quavanex.pprdispatcherjclient.pprdjcsidltube.CATComSidlCORBAClt");
                            }
                            catch (java.lang.ClassNotFoundException ex2)
                            {
                                ex2.printStackTrace();
                                throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                            }
                        }
                        try
                        {
                            object[] arguments = new object[] { iConnectionParameters };
                            java.lang.Class[] parameterTypes = new java.lang.Class[] { java.lang.Class.FromType(typeof(java.util.Hashtable)) };
                            // getConstructor finds only public constructors, so the target class
                            // must expose a public constructor that takes a Hashtable.
                            java.lang.reflect.Constructor constructor = transmitterClass.getConstructor(parameterTypes);
                            // A failed cast to CATIComSidlTube lands in the catch below and is
                            // reported as CANTCREATETUBE.
                            this._RealTransmitter = (CATIComSidlTube)constructor.newInstance(arguments);
                        }
                        catch (System.Exception t)
                        {
                            ThrowableWrapper.wrapThrowable(t).printStackTrace();
                            throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                        }
                    }

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public virtual sbyte[] Transmit(sbyte[] question)
                    {
                        // Guards against an unset implementation by raising the same message id
                        // that construction failures use.
                        if (this._RealTransmitter == null)
                        {
                            throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                        }
                        return this._RealTransmitter.Transmit(question);
                    }

                    [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
                    public virtual object MemberwiseClone()
                    {
                        ObjectImpl.clone(this);
                        return base.MemberwiseClone();
                    }

                    [JavaFlags(4227073)]
                    public override string ToString() => ObjectImpl.jloToString(this);
                }
            }
        }
    }
}
