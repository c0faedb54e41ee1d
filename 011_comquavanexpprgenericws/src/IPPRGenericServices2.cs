/*
 * Declares a J#-visible interface for a session-based generic object service; the Guid fixes its
 * COM identity. Each operation returns a Status and delivers its payload by filling a holder
 * object that the caller passes in. The token-bearing calls depend on sessionLogin, which fills a
 * SessionTokenHolder; that token is then passed to the other calls until sessionLogout.
 * getUserInformation and sessionLogin take UserNamePassword instead of a token. The Replica that
 * getUserInformation fills has the same type that sessionLogin takes as iSelectedEnvironment.
 */
using System;
using com.ms.vjsharp.cor;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.pprgenericws.pprvisualdef;

namespace com.quavanex.pprgenericws {

    //-------------------------------------------------------------------------
    // Interface IPPRGenericServices2
    // Purpose: C# PPR Generic Web Services 
    //-------------------------------------------------------------------------
    [JavaInterface]
    [System.Runtime.InteropServices.Guid("36e7d527-9891-4b00-89ed-9b4c3f430c03")]
    public interface IPPRGenericServices2 {
        
        /// <summary>
        /// The attribute declares CATServiceException as the one Java-checked exception. The new
        /// object's Identifier comes back through oObjectIdentifier, not through the Status.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status createObject(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            com.quavanex.catjsystem.catjsyreplica.Replica iData,
            IdentifierHolder oObjectIdentifier);

        /// <summary>
        /// Takes a single Replica like createObject, but returns an array of Identifiers through
        /// IdentifierArrayHolder.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status createObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            com.quavanex.catjsystem.catjsyreplica.Replica iData,
            IdentifierArrayHolder oObjectIdentifiers);        

        /// <summary>
        /// Takes only the session token and one Identifier, with no holder, so the returned Status
        /// is the only result.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status deleteObject(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iObjectIdentifier);

        /// <summary>
        /// This is the array form of deleteObject. Like it, it has no holder argument.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status deleteObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier[] iObjectIdentifiers);

        /// <summary>
        /// Starts from one Identifier and walks the named relation in iDirection, to a depth of
        /// iNumberOfLevels. SelectExpression filters what is reached. Results come back as a
        /// Replica.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status expandObject(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iStartObjectIdentifier,
            String iRelationName,
            DirEnum iDirection,
            SelectExpression iSelectExpression,
            int iNumberOfLevels,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults);

        /// <summary>
        /// Takes the same inputs as expandObject but yields only an int count through IntHolder, so
        /// a caller can size a result before fetching it.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status expandObjectCount(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iStartObjectIdentifier,
            String iRelationName,
            DirEnum iDirection,
            SelectExpression iSelectExpression,
            int iNumberOfLevels,
            com.quavanex.catjwsinfra.catjwsitype.IntHolder oNumberOfEntities);

        /// <summary>
        /// In this signature iNumberOfLevels comes before iSelectExpression, the reverse of the
        /// other expand methods. Positional callers and implementers must follow this exact order.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status expandObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier[] iStartObjectIdentifiers,
            String iRelationName,
            DirEnum iDirection,
            int iNumberOfLevels,
            SelectExpression iSelectExpression,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults);

        /// <summary>
        /// This is the count form of expandObjects. It keeps the SelectExpression-then-levels order
        /// used by expandObject, not the order used by expandObjects.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status expandObjectsCount(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier[] iStartObjectIdentifiers,
            String iRelationName,
            DirEnum iDirection,
            SelectExpression iSelectExpression,
            int iNumberOfLevels,
            com.quavanex.catjwsinfra.catjwsitype.IntHolder oNumberOfEntities);

        /// <summary>
        /// Takes one ClassIdentifier plus an array of extension ClassIdentifiers, filtered by
        /// ModeClause. The definitions come back as a Replica.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getAttributesDefinition(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            ClassIdentifier iType,
            ClassIdentifier[] iExtensions,
            ModeClause iModeClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes);

        /// <summary>
        /// This is the batched form of getAttributesDefinition. Each ClassAndExtensions entry pairs
        /// a type with its extensions in place of the separate arguments.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getAttributesDefinitions(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            ClassAndExtensions[] iTypes,
            ModeClause iModeClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes);

        /// <summary>
        /// Fills two holders: the attribute Replica and a PPRDisplayDefinitionHolder. Both are
        /// written by one call, so a caller reads them together.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getAttributesDisplayDefinition(
            com.quavanex.catjwsinfra.SessionToken  iSessionId,
            ClassIdentifier iType,
            ClassIdentifier[] iExtensions,
            ModeClause iModeClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes,
            com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder oDisplayCharacteristics);

        /// <summary>
        /// This is the batched form of getAttributesDisplayDefinition. Display data comes back as
        /// an array holder, while the attributes still share a single ReplicaHolder.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getAttributesDisplayDefinitions(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            ClassAndExtensions[] iTypes,
            ModeClause iModeClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes,
            com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionArrayHolder oDisplayCharacteristics);
        
        /// <summary>
        /// Returns one class definition as a Replica, looked up by ClassIdentifier.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getClassDefinition(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            ClassIdentifier iClassId,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oClassDefinition);

        /// <summary>
        /// Takes an array of PackageIdentifiers and fills a ClassIdentifierArrayHolder, so the
        /// output is identifiers rather than full definitions.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getClassesShortDefinition(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            PackageIdentifier[] iPackages,
            ClassIdentifierArrayHolder oTypes);
        
        /// <summary>
        /// Document content comes back inside a Replica. No MIME data is returned here.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getDocumentStream(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iObjectIdentifier,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument);
          
        /// <summary>
        /// Matches getDocumentStream but also fills a MimeInfoHolder alongside the streamed
        /// Replica.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getDocumentStream1(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iObjectIdentifier,
            MimeInfoHolder oMime,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument);

        /// <summary>
        /// Returns a string through StringHolder rather than a Replica.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getDocumentURL(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iObjectIdentifier,
            com.quavanex.catjwsinfra.catjwsitype.StringHolder oDocumentURL);

        /// <summary>
        /// SelectClause here differs from the SelectExpression used by the query and expand calls.
        /// It chooses what is read for the given Identifier.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getObject(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier iObjectIdentifier,
            SelectClause iSelectClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults);

        /// <summary>
        /// This is the array form of getObject. All Identifiers share one SelectClause, and the
        /// results share one Replica.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            Identifier[] iIdentifiers,
            SelectClause iSelectClause,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults);

        /// <summary>
        /// Takes only the session token, with no filter, and fills an array of package definitions.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getPackagesDefinition(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            PackageDefinitionArrayHolder oPackages);

        /// <summary>
        /// Needs no SessionToken, so it can be called before sessionLogin.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status getUserInformation(
            UserNamePassword iUserIdentity,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oUserEnvironment);

        /// <summary>
        /// StartRange and EndRange are plain ints passed through unchanged. Any limits on them are
        /// left to the implementation.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status queryObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            SelectExpression iSelectExpression,
            int StartRange,
            int EndRange,
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults);

        /// <summary>
        /// Takes the same SelectExpression as queryObjects but no range, and fills an IntHolder
        /// with the count.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status queryObjectsCount(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            SelectExpression iSelectExpression,
            com.quavanex.catjwsinfra.catjwsitype.IntHolder oResultsCount);

        /// <summary>
        /// This is the only method that produces a SessionToken, and it does so through
        /// SessionTokenHolder.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status sessionLogin(
            UserNamePassword iUserIdentity,
            com.quavanex.catjsystem.catjsyreplica.Replica iSelectedEnvironment,
            com.quavanex.catjwsinfra.SessionTokenHolder oSessionId);

        /// <summary>
        /// Takes only the token and fills no holder; it ends the session opened by sessionLogin.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status sessionLogout(
            com.quavanex.catjwsinfra.SessionToken iSessionId);

        /// <summary>
        /// Unlike the create methods, this returns no identifiers. Only the Status reports the
        /// outcome.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        Status updateObjects(
            com.quavanex.catjwsinfra.SessionToken iSessionId,
            com.quavanex.catjsystem.catjsyreplica.Replica iData);
    }
}
