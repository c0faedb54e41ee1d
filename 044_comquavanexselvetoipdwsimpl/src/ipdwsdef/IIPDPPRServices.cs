// The service interface that IPDPPRServices implements (JavaInterfaces names it).
namespace com.quavanex.selveto.ipdwsdef
{
    /// <summary>
    /// Each call of the service returns a Status and hands its actual result back through the
    /// holder passed as its last parameter.
    /// </summary>
    [com.ms.vjsharp.cor.JavaInterface]
    public interface IIPDPPRServices
    {
        com.quavanex.pprgenericws.Status getClassDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.ClassIdentifier iClassId, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oClassDefinition);
        com.quavanex.pprgenericws.Status getDocumentURL(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.catjwsinfra.catjwsitype.StringHolder oDocumentURL);
        /// <summary>
        /// Unlike the other calls, this one identifies the caller by user name and password instead
        /// of by a session token.
        /// </summary>
        com.quavanex.pprgenericws.Status getUserInformation(com.quavanex.pprgenericws.UserNamePassword iUserIdentity, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oUserEnvironment);
    }
}
