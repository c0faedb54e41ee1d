/*
 * Abstract base for IPPRGenericServices2 in which every method returns null and leaves its holder
 * arguments untouched, so a subclass overrides only the calls it serves. Results travel back
 * through holder parameters such as ReplicaHolder, IntHolder or IdentifierHolder, while the return
 * value is a Status. Most parameters carry an i prefix for inputs and an o prefix for outputs.
 * Apart from getUserInformation and sessionLogin, which take a UserNamePassword, every method
 * takes a SessionToken as its first argument.
 */
using System;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
using com.quavanex.pprgenericws.pprvisualdef;
namespace com.quavanex.pprgenericws
{
	
	public abstract class PPRGenericServices2Base:IPPRGenericServices2
	{
		/// <summary>
		/// A caller of a subclass that does not override this gets a null Status and an unchanged
		/// oUserEnvironment.
		/// </summary>
		public virtual Status getUserInformation(UserNamePassword iUserIdentity, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oUserEnvironment)
		{
			return null;
		}
		
		/// <summary>
		/// An override has to place the new token in oSessionId itself; this default leaves the
		/// holder as passed.
		/// </summary>
		public virtual Status sessionLogin(UserNamePassword iUserIdentity, Replica iSelectedEnvironment, SessionTokenHolder oSessionId)
		{
			return null;
		}
		
		public virtual Status sessionLogout(SessionToken iSessionId)
		{
			return null;
		}
		
		public virtual Status getPackagesDefinition(SessionToken iSessionId, PackageDefinitionArrayHolder oPackages)
		{
			return null;
		}
		
		
		/// <summary>
		/// iPackages narrows the classes asked for; the result is meant to arrive in oTypes as
		/// ClassIdentifier entries.
		/// </summary>
		public virtual Status getClassesShortDefinition(SessionToken iSessionId, PackageIdentifier[] iPackages, ClassIdentifierArrayHolder oTypes)
		{
			return null;
		}
		
		
		public virtual Status getClassDefinition(SessionToken iSessionId, ClassIdentifier iClassId, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oClassDefinition)
		{
			return null;
		}
		
		/// <summary>
		/// Single-type variant: one class plus its extensions as separate arguments, whereas
		/// getAttributesDefinitions takes ClassAndExtensions pairs to cover several types in one
		/// call.
		/// </summary>
		public virtual Status getAttributesDefinition(SessionToken iSessionId, ClassIdentifier iType, ClassIdentifier[] iExtensions, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes)
		{
			return null;
		}
		
		
		public virtual Status getAttributesDefinitions(SessionToken iSessionId, ClassAndExtensions[] iTypes, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes)
		{
			return null;
		}
		
		
		/// <summary>
		/// Display variant with two outputs, attribute definitions in oAttrDefs and display
		/// characteristics in oDisplayCharacteristics; the plural form below uses an array holder
		/// for the latter.
		/// </summary>
		public virtual Status getAttributesDisplayDefinition(SessionToken iSessionId, ClassIdentifier iType, ClassIdentifier[] iExtensions, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttrDefs, PPRDisplayDefinitionHolder oDisplayCharacteristics)
		{
			return null;
		}
		
		
		public virtual Status getAttributesDisplayDefinitions(SessionToken iSessionId, ClassAndExtensions[] iTypes, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttrDefs, PPRDisplayDefinitionArrayHolder oDisplayCharacteristics)
		{
			return null;
		}
		
		
		/// <summary>
		/// createObject fills a single IdentifierHolder while createObjects fills an
		/// IdentifierArrayHolder; both take their data as one Replica.
		/// </summary>
		public virtual Status createObject(SessionToken iSessionId, Replica iData, IdentifierHolder oObjectIdentifier)
		{
			return null;
		}
		
		
		public virtual Status createObjects(SessionToken iSessionId, Replica iData, IdentifierArrayHolder oObjectIdentifiers)
		{
			return null;
		}
		
		
		public virtual Status deleteObject(SessionToken iSessionId, Identifier iObjectIdentifier)
		{
			return null;
		}
		
		
		/// <summary>
		/// Batch form of deleteObject taking an Identifier array.
		/// </summary>
		public virtual Status deleteObjects(SessionToken iSessionId, Identifier[] iObjectIdentifiers)
		{
			return null;
		}
		
		
		public virtual Status updateObjects(SessionToken iSessionId, Replica iData)
		{
			return null;
		}
		
		
		public virtual Status getObject(SessionToken iSessionId, Identifier iObjectIdentifier, SelectClause iSelectClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
		{
			return null;
		}
		
		
		/// <summary>
		/// Same select clause is applied to every identifier in iIdentifiers.
		/// </summary>
		public virtual Status getObjects(SessionToken iSessionId, Identifier[] iIdentifiers, SelectClause iSelectClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
		{
			return null;
		}
		
		/// <summary>
		/// Counts the matches of a select expression through oResultsCount, alongside queryObjects
		/// which fetches them.
		/// </summary>
		public virtual Status queryObjectsCount(SessionToken iSessionId, SelectExpression iSelectExpression, IntHolder oResultsCount)
		{
			return null;
		}
		
		/// <summary>
		/// StartRange and EndRange are not read here; how they bound the results is left to an
		/// override.
		/// </summary>
		public virtual Status queryObjects(SessionToken iSessionId, SelectExpression iSelectExpression, int StartRange, int EndRange, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
		{
			return null;
		}
		
		/// <summary>
		/// The four expand calls share a start identifier, relation name, DirEnum direction, select
		/// expression and level count.
		/// </summary>
		public virtual Status expandObjectCount(SessionToken iSessionId, Identifier iStartObjectIdentifier, System.String iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, IntHolder oNumberOfEntities)
		{
			return null;
		}
		
		public virtual Status expandObject(SessionToken iSessionId, Identifier iStartObjectIdentifier, System.String iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
		{
			return null;
		}
		
		public virtual Status expandObjectsCount(SessionToken iSessionId, Identifier[] iStartObjectIdentifiers, System.String iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, IntHolder oNumberOfEntities)
		{
			return null;
		}
		
		/// <summary>
		/// Unlike the other three expand calls, this signature takes iNumberOfLevels before
		/// iSelectExpression, so positional callers must keep that order.
		/// </summary>
		public virtual Status expandObjects(SessionToken iSessionId, Identifier[] iStartObjectIdentifiers, System.String iRelationName, DirEnum iDirection, int iNumberOfLevels, SelectExpression iSelectExpression, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
		{
			return null;
		}
		
		public virtual Status getDocumentStream(SessionToken iSessionId, Identifier iObjectIdentifier, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument)
		{
			return null;
		}
		
		/// <summary>
		/// Same as getDocumentStream with an extra MimeInfoHolder output for the document's MIME
		/// type and version.
		/// </summary>
		public virtual Status getDocumentStream1(SessionToken iSessionId, Identifier iObjectIdentifier, MimeInfoHolder oMimeInfo, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument)
		{
			return null;
		}
		
		/// <summary>
		/// Returns a URL string through StringHolder instead of streaming the content.
		/// </summary>
		public virtual Status getDocumentURL(SessionToken iSessionId, Identifier iObjectIdentifier, StringHolder oDocumentURL)
		{
			return null;
		}
		
		/// <summary>
		/// Abstract, so this runs only as part of a subclass constructor.
		/// </summary>
		public PPRGenericServices2Base()
		{
		}
	}
}
