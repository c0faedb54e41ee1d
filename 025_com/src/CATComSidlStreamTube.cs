/*
 * Front object for a streaming tube. It picks a transport implementation by class name, creates it
 * by reflection and forwards every stream request to it. The constructor chooses among four class
 * names. Whether the connection parameters contain a "ServerTokenProvider" entry selects the MU
 * variant, and whether the environment variable TUBEPAQUET2 is set selects the PLM package. When
 * loading or construction fails, it prints the stack trace and throws a CATComSidlTubeException
 * with message id "CANTCREATETUBE", so no object with an empty transmitter is returned.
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
                /// Stream tube interface.
                /// </summary>
                [JavaInterfaces("1;com/quavanex/v5jsystem/sidltube/CATIComSidlStreamTube;")]
                public class CATComSidlStreamTube : CATIComSidlStreamTube
                {
                    /// <summary>
                    /// The reflected implementation that receives every call. It is set once in the
                    /// constructor and never reassigned.
                    /// </summary>
                    private CATIComSidlStreamTube _RealTransmitter;

                    /// <summary>
                    /// Static factory that simply runs the constructor, so it throws the same
                    /// exceptions.
                    /// </summary>
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public static CATIComSidlStreamTube CATComSidlCreateStreamTube(java.util.Hashtable iConnectionParameters) => new CATComSidlStreamTube(iConnectionParameters);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public CATComSidlStreamTube(java.util.Hashtable iConnectionParameters)
                    {
                        java.lang.Class transmitterClass;
                        string className;
                        _RealTransmitter = null;
                        transmitterClass = null;
                        // A null parameter table counts as having no token provider and leads to
                        // one of the two non-MU classes.
                        if (iConnectionParameters != null && iConnectionParameters.@get("ServerTokenProvider") != null)
                        {
                            if (com.quavanex.v5jsystem.v5jsyenv.ENVAccess.getEnv("TUBEPAQUET2") != null)
                            {
                                className = "com.quavanex.plmjsidlcomorb.plmjsidlcomcorbaclt.PLMSidlComStreamCORBACltMU";
                            }
                            else
                            {
                                className = "com.quavanex.pprdispatcherjclient.pprdjcsidltube.CATComSidlStreamCORBACltMU";
                            }
                        }
                        else
                        {
                            if (com.quavanex.v5jsystem.v5jsyenv.ENVAccess.getEnv("TUBEPAQUET2") != null)
                            {
                                className = "com.quavanex.plmjsidlcomorb.plmjsidlcomcorbaclt.PLMSidlComStreamCORBAClt";
                            }
                            else
                            {
                                className = "com.quavanex.pprdispatcherjclient.pprdjcsidltube.CATComSidlStreamCORBAClt";
                            }
                        }
                        try
                        {
                            // The class is resolved by name at run time, so the transport assembly
                            // only has to be present when the tube is created.
                            transmitterClass = java.lang.Class.forName(className);
                        }
                        catch (java.lang.ClassNotFoundException ex)
                        {
                            ex.printStackTrace();
                            throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                        }
                        try
                        {
                            object[] arguments = new object[] { iConnectionParameters };
                            java.lang.Class[] parameterTypes = new java.lang.Class[] { java.lang.Class.FromType(typeof(java.util.Hashtable)) };
                            // getDeclaredConstructor also finds a constructor that is declared but
                            // not public, whereas CATComSidlTube uses getConstructor, which finds
                            // public constructors only. The chosen class must declare a
                            // constructor that takes exactly a Hashtable.
                            java.lang.reflect.Constructor constructor = transmitterClass.getDeclaredConstructor(parameterTypes);
                            object obj = constructor.newInstance(arguments);
                            // If the created object does not implement CATIComSidlStreamTube, the
                            // cast failure is caught below and reported as CANTCREATETUBE.
                            this._RealTransmitter = (CATIComSidlStreamTube)obj;
                        }
                        catch (System.Exception ex2)
                        {
                            // Every reflection failure is logged and then reduced to the same
                            // message id, so callers cannot tell a missing constructor from one
                            // that threw.
                            ThrowableWrapper.wrapThrowable(ex2).printStackTrace();
                            throw new CATComSidlTubeException("CATComSidlTubeException", "CANTCREATETUBE");
                        }
                    }

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public virtual CATIComSidlOutputStream GetQueryStream() => this._RealTransmitter.GetQueryStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public virtual CATIComSidlInputStream GetAnswerStream() => this._RealTransmitter.GetAnswerStream();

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
