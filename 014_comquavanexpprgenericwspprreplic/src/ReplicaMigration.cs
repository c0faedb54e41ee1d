/*
 * Converts a replica between two object models in both directions. fromNewToOld and fromOldToNew
 * are the only public entry points, and every other method is a static helper with no shared
 * state. Each direction first rebuilds the class definitions so that a class is created only after
 * its super class. It then creates every instance, and only after that fills attribute values,
 * because relationship values are translated through Hashtables from source to target instances
 * that must be complete before any value is copied. In the new model one old instance is a chain
 * of related instances, one per class along its extension line, and getLeaves and getLeaf pick the
 * most derived piece of such a chain. Class and attribute metadata travel as fields of a property
 * named "GeneralProperties" through the transferMetaAttributes overloads.
 */
using System;
using System.Collections;
using com.quavanex.pprgenericws.pprreplica.dsattributes; 

namespace com.quavanex.pprgenericws.pprreplica
{
	/// <summary>
	/// This programm only purpose is to migrate older Replica objects into new ones of DR patch.
	/// It should be used by tool and external tasks developers who would like to have seemless behaviors between releases.
	/// We need to allow to use the new replica in the old way. It may be useful in the transition process.
	/// </summary>
public class ReplicaMigration
{


	// ------------------------- //
	// ----- Public Methods ---- //
	// ------------------------- // 

	/// <summary>Creates an old replica from a new one.</summary>
	/// <param name="iNew">new Replica</param>
	/// <returns>The corresponding old Replica.</returns>
	public static Replica fromNewToOld(com.quavanex.catjsystem.catjsyreplica.Replica iNew)
	{
		// Builds the old replica in four steps. First come the class definitions with their
		// attributes. Then the models are added to the ModelSet in super-class-first order. Then
		// one old instance is made per chain of related new instances, and finally attribute
		// values are filled. The replica name is the only replica-level data carried over.
		string replicaName=iNew.getName();
		Replica replicaOld=new Replica(replicaName);

		//First step of treatment : create all ClassDefs
		System.Collections.Hashtable mapClassesNewToOld=new System.Collections.Hashtable();
		// vModels gets one Model per new ClassDef in the same order as classDefsNew, and step
		// three relies on this: models[j] is read as the model of classDefsNew.getItem(j).
		System.Collections.ArrayList vModels=new System.Collections.ArrayList();

		com.quavanex.catjsystem.catjsyreplica.ClassDefSet classDefsNew=iNew.getClasses();
		for (int i=0;i<classDefsNew.getCount();i++) 
		{
			com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=classDefsNew.getItem(i);
			// The old ClassDef takes only the name here; its super name, metadata and attributes
			// are added below.
			com.quavanex.pprgenericws.pprreplica.ClassDef classDefOldX=new com.quavanex.pprgenericws.pprreplica.ClassDef(classDefNew.getName());
			mapClassesNewToOld[classDefNew]=classDefOldX;
			// An extension keeps its link to the extended class only by name; step two resolves
			// that name against the other old class names.
			if (classDefNew.isAnExtension()) classDefOldX.setSuperName(classDefNew.getExtendedClassDef().getName());
	
			//Class properties
			transferMetaAttributes(classDefNew,classDefOldX);

			//Attributes
			com.quavanex.catjsystem.catjsyreplica.AttributeDefList AttributesNew=classDefNew.getAttributes();
			// Each new attribute becomes an old AttributeDef of the same name, with its type
			// mapped by convert through the XSD type name.
			for (int j=0;j<AttributesNew.getCount();j++) 
			{
				com.quavanex.catjsystem.catjsyreplica.AttributeDef AttributeNew=AttributesNew.getItem(j);
				AttributeDef AttributeOld=new AttributeDef(AttributeNew.getName(),convert(AttributeNew.getAttributeType()));

				//Attribute properties
				transferMetaAttributes(AttributeNew,AttributeOld);

				// A length of -1 means no length is set, so the old attribute's own default is
				// left as it is.
				if (AttributeNew.getLength()!=-1) AttributeOld.setLength(AttributeNew.getLength());
				AttributeOld.setMultiValuation(AttributeNew.isMultiValuated());
				// Only composition is carried over; for any other case the old attribute keeps the
				// aggregation type its constructor gives.
				if (AttributeNew.isCompositionMode()) AttributeOld.setAggregationType(AggregationType.Composition);
				classDefOldX.getAttributes().add(AttributeOld);
			}
			
			// Models wrap the finished class definitions and stay outside the replica until step
			// two adds them in order.
			vModels.Add(new Model(classDefOldX));
		}

		//Second step of treatment : create Models rightly ordered
		Model[] models=new Model[vModels.Count];
		vModels.CopyTo(models);
		// treated[i] marks models already added to modelSet; Sum holds how many were still
		// untreated after the previous pass, starting at the total count.
		bool[] treated=new bool[models.Length];
		ModelSet modelSet = replicaOld.getModels();
		int Sum=treated.Length;
		while (true)
		{
			// Each pass adds every model whose class is a root or whose super name matches an
			// already added model, including one added earlier in the same pass. Example with [B
			// extends C, C extends A, A]: pass one adds only A, pass two adds C (B is checked
			// before C, so it waits), and pass three adds B.
			for (int i=0;i<models.Length;i++) 
			{
				if (treated[i]) continue;
				string lSuperName=models[i].getClassDef().getSuperName();
				if (lSuperName==null || lSuperName.Length==0)
				{ 
					modelSet.add(models[i]);
					treated[i]=true;
				}
				else
				{
					for (int j=0;j<models.Length;j++)
					{
						if (!treated[j]) continue;
						ClassDef lClassDefOld=models[j].getClassDef();
						if (lSuperName.Equals(lClassDefOld.getClassName())) 
						{modelSet.add(models[i]);treated[i]=true;break;}
					}
				}
			}
			
			// A pass that adds nothing leaves lCpt equal to Sum and raises "Circularity error". A
			// super name that matches no class at all ends the same way, not only a real cycle.
			int lCpt=0;
			for (int j=0;j<treated.Length;j++) if (!treated[j]) lCpt++;
			if (lCpt==0) break;
			if (lCpt==Sum) throw new java.lang.RuntimeException("Circularity error");
			Sum=lCpt;
		}

		//Third step of treatment : fill Models and create instances. One new instance corresponds to one old instance.
		// To take into account that extension has become composition, other related new instances may exist
		System.Collections.Hashtable mapInstancesNewToOld=new System.Collections.Hashtable();
		// models keeps the original classDefsNew order, not the reordered ModelSet order, so
		// models[j] is the model built for classDefsNew.getItem(j).
		for (int j=0;j<classDefsNew.getCount();j++) 
		{
			com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=classDefsNew.getItem(j);
			com.quavanex.catjsystem.catjsyreplica.InstanceSet instances=classDefNew.getInstances();
			Model model=models[j];
			for (int i=0;i<instances.getCount();i++)
			{
				com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=instances.getItem(i);
				// Related instances are the other pieces of the same extension chain, and the
				// whole group becomes a single old instance.
				com.quavanex.catjsystem.catjsyreplica.Instance[] groupInstanceNew=instanceNew.getRelatedInstances();

				//No related instance, it is easy
				if (groupInstanceNew.Length==0)
				{
					Instance instanceOld=model.createInstance();
					mapInstancesNewToOld[instanceNew]=instanceOld;
					continue;
				}
				
				com.quavanex.catjsystem.catjsyreplica.Instance[] group=new com.quavanex.catjsystem.catjsyreplica.Instance[groupInstanceNew.Length+1];
				group[0]=instanceNew;
				for (int k=0;k<groupInstanceNew.Length;k++) group[k+1]=groupInstanceNew[k];
				// getLeaves keeps only the piece of the most derived class. Two sibling
				// extensions, or no extension at all, give a length other than one and raise the
				// exception.
				group=getLeaves(group);
				if (group.Length!=1) throw new java.lang.RuntimeException("Multiple independant extensions");
				// The old instance is created only while visiting the leaf itself. The chain
				// therefore gets exactly one old instance, in the model of the leaf's class,
				// whichever piece is met first; the other pieces are filled into it in step four.
				if (group[0]==instanceNew)
				{
					Instance instanceOld=model.createInstance();
					mapInstancesNewToOld[instanceNew]=instanceOld;
				}
			}

			//Check compositions
			com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributionsNew=classDefNew.getAttributes();			
			// Targets of composition relationships get their old instances through
			// createOldCompositionInstance, which also walks the compositions of those targets. A
			// value is followed only when the attribute is defined, not cleared, a relationship
			// and in composition mode.
			for (int k=0;k<instances.getCount();k++)
			{
				com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=instances.getItem(k);
				for (int m=0;m<attributionsNew.getCount();m++) 
					if (instanceNew.isDefined(m) && !instanceNew.isCleared(m) && (attributionsNew.getItem(m).getAttributeType()==com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship) && (attributionsNew.getItem(m).isCompositionMode()))
						if (attributionsNew.getItem(m).isMultiValuated())
						{
                            // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
							com.quavanex.catjsystem.catjsyreplica.Instance[] values=(com.quavanex.catjsystem.catjsyreplica.Instance[])instanceNew.getValue(m);
							foreach (com.quavanex.catjsystem.catjsyreplica.Instance instanceNewComp in values) createOldCompositionInstance(instanceNewComp,models,mapInstancesNewToOld);
						}
						else
						{
                            // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
							com.quavanex.catjsystem.catjsyreplica.Instance instanceNewComp=(com.quavanex.catjsystem.catjsyreplica.Instance)instanceNew.getValue(m);
							createOldCompositionInstance(instanceNewComp,models,mapInstancesNewToOld);
						}
			}
		}

		//Fourth step of treatment : fill Instances
		System.Collections.IEnumerator enumKeys=mapInstancesNewToOld.Keys.GetEnumerator();
		// Filling runs only after every old instance exists, because fillOldInstance translates
		// relationship values through mapInstancesNewToOld; a target missing from the map becomes
		// null.
		while (enumKeys.MoveNext())
		{
			com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=(com.quavanex.catjsystem.catjsyreplica.Instance)enumKeys.Current;
			Instance instanceOld=(Instance)mapInstancesNewToOld[instanceNew];
			fillOldInstance(instanceNew,instanceOld,mapInstancesNewToOld);

			//Do same with related instances
			com.quavanex.catjsystem.catjsyreplica.Instance[] groupInstanceNew=instanceNew.getRelatedInstances();
			// The other pieces of the chain are filled into the same old instance, so attributes
			// declared on any class along the chain end up on it, each matched by name in the old
			// class.
			foreach (com.quavanex.catjsystem.catjsyreplica.Instance instanceNewComp in groupInstanceNew)
			{
				fillOldInstance(instanceNewComp,instanceOld,mapInstancesNewToOld);
			}
		}

		return replicaOld;
	}

	// ------------------------- //
	// ----- Private Methods ---- //
	// ------------------------- // 

	private static void createOldCompositionInstance(com.quavanex.catjsystem.catjsyreplica.Instance iInstanceNew,Model[] iModels,System.Collections.Hashtable iMapInstancesNewToOld)
	{
		// Creates the old instance for a composed new instance, then repeats this for whatever
		// that instance composes. Unlike step three, the old Instance is built with its
		// constructor and attached to the InstanceSet of the first model whose class name equals
		// the new class name; when no model matches, the set stays null. A chain of related pieces
		// gets an old instance only when iInstanceNew is its leaf.
		com.quavanex.catjsystem.catjsyreplica.Instance[] group;
		com.quavanex.catjsystem.catjsyreplica.Instance[] groupIpNew=iInstanceNew.getRelatedInstances();
		if (groupIpNew.Length==0)
		{
			Instance newInstanceOld=new Instance();
			InstanceSet newInstanceSetOld=null;
			for (int i = 0;i<iModels.Length;i++)
			{
				if (iModels[i].getClassDef().getClassName().Equals(iInstanceNew.getClassDef().getName()))
				{
					newInstanceSetOld=iModels[i].getInstances();
					break;
				}
			}
			newInstanceOld.setInstanceSet(newInstanceSetOld);
			iMapInstancesNewToOld[iInstanceNew]=newInstanceOld;

			// A piece without related instances is its own group, so its own composition
			// attributes are scanned below.
			group=new com.quavanex.catjsystem.catjsyreplica.Instance[1];
			group[0]=iInstanceNew;
		}
		else
		{
			group=new com.quavanex.catjsystem.catjsyreplica.Instance[groupIpNew.Length+1];
			group[0]=iInstanceNew;
			for (int i = 0;i<groupIpNew.Length;i++) group[i+1]=groupIpNew[i];
			// As in step three, only the leaf survives getLeaves, so group holds one instance and
			// only the leaf's compositions are scanned below. When iInstanceNew is not the leaf,
			// nothing is created for it here.
			group=getLeaves(group);
			if (group.Length!=1) throw new java.lang.RuntimeException("Multiple independant extensions");
			if (group[0]==iInstanceNew)
			{
				Instance newInstanceOld=new Instance();
				InstanceSet newInstanceSetOld=null;
				for (int i = 0;i<iModels.Length;i++)
				{
					if (iModels[i].getClassDef().getClassName().Equals(iInstanceNew.getClassDef().getName()))
					{
						newInstanceSetOld=iModels[i].getInstances();
						break;
					}
				}
				newInstanceOld.setInstanceSet(newInstanceSetOld);
				iMapInstancesNewToOld[iInstanceNew]=newInstanceOld;
			}
		}

		// Each instance reached through a composition value gets a recursive call, so a whole
		// composition tree is converted depth-first.
		for (int i = 0;i<group.Length;i++)
		{
			com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=group[i];
			com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributionsNew=instanceNew.getClassDef().getAttributes();
			for (int j=0;j<attributionsNew.getCount();j++) 
				if (instanceNew.isDefined(j) && !instanceNew.isCleared(j) && (attributionsNew.getItem(j).getAttributeType()==com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship) && (attributionsNew.getItem(j).isCompositionMode()))
					if (attributionsNew.getItem(j).isMultiValuated())
					{
                        // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
						com.quavanex.catjsystem.catjsyreplica.Instance[] values=(com.quavanex.catjsystem.catjsyreplica.Instance[])instanceNew.getValue(j);
						foreach (com.quavanex.catjsystem.catjsyreplica.Instance instanceNewComp in values) createOldCompositionInstance(instanceNewComp,iModels,iMapInstancesNewToOld);
					}
					else
					{
                        // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
						com.quavanex.catjsystem.catjsyreplica.Instance instanceNewComp=(com.quavanex.catjsystem.catjsyreplica.Instance)instanceNew.getValue(j);
						createOldCompositionInstance(instanceNewComp,iModels,iMapInstancesNewToOld);
					}
		}
	}


	/// <summary>
	/// Copies the defined, non-cleared values of one new piece into an old instance, matching
	/// attributes by name in the old instance's class. Every attribute name of the new class must
	/// therefore exist in the old class. Relationship values are replaced by their mapped old
	/// instances, or null for a target absent from iMapInstancesNewToOld, and passed with the extra
	/// true argument. Other values are passed as they are.
	/// </summary>
	private static void fillOldInstance(com.quavanex.catjsystem.catjsyreplica.Instance iInstanceNew, Instance iInstanceOld, System.Collections.Hashtable iMapInstancesNewToOld)
	{
		com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributesNew=iInstanceNew.getClassDef().getAttributes();
		for (int index=0;index<attributesNew.getCount();index++)
		{
			if (!iInstanceNew.isDefined(index) || iInstanceNew.isCleared(index)) continue;
			AttributeDef attributeOld=iInstanceOld.getClassDef().getAttributes().getItem(attributesNew.getItem(index).getName());
			if (attributeOld.getAttributeType()==AttributeType.Relationship)
				if (attributeOld.isMultiValuated())
				{
                    // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
                    com.quavanex.catjsystem.catjsyreplica.Instance[] instancesFromAttribute=(com.quavanex.catjsystem.catjsyreplica.Instance[])iInstanceNew.getValue(index);
					Instance[] instancesToPut=new Instance[instancesFromAttribute.Length];
					// Elements are mapped one by one, so the old array keeps the length and order
					// of the new one.
					for (int k=0;k<instancesFromAttribute.Length;k++) instancesToPut[k]=(Instance)iMapInstancesNewToOld[instancesFromAttribute[k]];
					iInstanceOld.setValue(attributeOld.getAttributeName(),instancesToPut,true);
				}
				else iInstanceOld.setValue(attributeOld.getAttributeName(),iMapInstancesNewToOld[iInstanceNew.getValue(index)],true);
			else
			iInstanceOld.setValue(attributeOld.getAttributeName(),iInstanceNew.getValue(index));
		}
	}


	/// <summary>Creates a new replica from an old one.</summary>
	/// <param name="iOld">old Replica</param>
	/// <returns>The corresponding new Replica.</returns>
	public static com.quavanex.catjsystem.catjsyreplica.Replica fromOldToNew(Replica iOld)
	{
		// Builds the new replica in five steps: root class definitions, extension class
		// definitions, the attributes each class declares itself, one chain of new instances per
		// old instance plus extra chains for composed instances, and finally attribute values.
		// After that, composition values are written a second time with composition mode on. Then
		// the root pieces of the extra chains are taken out of their class's instance set.
		com.quavanex.catjsystem.catjsyreplica.Replica replicaNew=null;

		string replicaName=iOld.getName();
		replicaNew=new com.quavanex.catjsystem.catjsyreplica.Replica(replicaName);

		//Retrieving old ClassDef.           
		ModelSet modelSetOld = iOld.getModels();
		// mapName indexes the old class definitions by class name so that super names can be
		// resolved; when two classes share a name, the later one wins.
		System.Collections.Hashtable mapName=new System.Collections.Hashtable();
		for (int i=0;i<modelSetOld.getCount();i++) 
		{
			com.quavanex.pprgenericws.pprreplica.ClassDef classDef=modelSetOld.getItem(i).getClassDef();
			mapName[classDef.getClassName()]=classDef;
		}

		//First step of treatment : create root ClassDef
		System.Collections.Hashtable mapOldNew = new System.Collections.Hashtable();

		for (int i=0;i<modelSetOld.getCount();i++) 
		{
			com.quavanex.pprgenericws.pprreplica.ClassDef classDefOld = modelSetOld.getItem(i).getClassDef();
			string lSuperName=classDefOld.getSuperName();
			if (lSuperName==null || lSuperName.Length==0)
			{ 
				// Roots are created first because every extension is created from the new ClassDef
				// of its super class.
				com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=replicaNew.createClassDef(classDefOld.getClassName());

				//Creation of Classdef property 
				com.quavanex.catjsystem.catjsyreplica.Property propertyNew=new com.quavanex.catjsystem.catjsyreplica.Property("GeneralProperties");
				transferMetaAttributes(classDefOld,propertyNew);               
				// The property is attached only when at least one metadata field was set, so a
				// class without metadata gets no GeneralProperties property.
				if (propertyNew.getPropertyFields().Length>0) classDefNew.addProperty(propertyNew);

				mapOldNew[classDefOld]=classDefNew;
			}
		}

		//Second step of treatment : create other classDef by recurrence.
		while (true)
		{
			// unmappedBefore is the number of class definitions still unmapped before this pass.
			int unmappedBefore = modelSetOld.getCount()-mapOldNew.Count;
			// Each pass creates every class whose super class is already mapped, including supers
			// mapped earlier in the same pass. Example with [C extends B, B extends A, A]: step
			// one maps A. Pass one skips C because B is not mapped yet, then maps B. Pass two maps
			// C.
			for (int i=0;i<modelSetOld.getCount();i++) 
			{
				com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=null;
				ClassDef classDefOldSuper=null;
				
				com.quavanex.pprgenericws.pprreplica.ClassDef classDefOldFull=modelSetOld.getItem(i).getClassDef();
				if (mapOldNew[classDefOldFull]!=null) continue;
				string lSuperName=classDefOldFull.getSuperName();
				if (lSuperName!=null && lSuperName.Length>0)
				{
					classDefOldSuper=(com.quavanex.pprgenericws.pprreplica.ClassDef)mapName[lSuperName];
					// A super name that matches no old class stops the conversion at once.
					if (classDefOldSuper==null) throw new java.lang.RuntimeException("Classdef not defined "+lSuperName);
					classDefNew = (com.quavanex.catjsystem.catjsyreplica.ClassDef) mapOldNew[classDefOldSuper];
					if (classDefNew!=null)
					{
						com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNewX=replicaNew.createClassDef(classDefOldFull.getClassName(),classDefNew);
						mapOldNew[classDefOldFull]=classDefNewX;
					}
				}
			}

			// When a pass maps nothing, the unmapped count stays the same and the replica is
			// rejected as "Inconsistent replica"; this also covers a cycle in the super chain.
			int unmappedAfter=modelSetOld.getCount()-mapOldNew.Count;
			if (unmappedAfter==0) break;
			if (unmappedAfter==unmappedBefore) throw new java.lang.RuntimeException("Inconsistent replica");
		}

		//Attributes
		System.Collections.Hashtable mapAttributionNewToOld=new System.Collections.Hashtable();
		// Every class is mapped at this point, so each old ClassDef gives its own declared
		// attributes to its new ClassDef, whatever order the Hashtable enumerates them in.
		System.Collections.IEnumerator classDefEnum = mapOldNew.Keys.GetEnumerator();
		while (classDefEnum.MoveNext())
		{
			com.quavanex.pprgenericws.pprreplica.ClassDef classDefOld=(com.quavanex.pprgenericws.pprreplica.ClassDef)classDefEnum.Current;
			com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=(com.quavanex.catjsystem.catjsyreplica.ClassDef)mapOldNew[classDefOld];
			int lLength = classDefOld.getAttributes().getCount();
			for (int i=0; i < lLength ; i++)
			{ 
				AttributeDef attributeDef=classDefOld.getAttributes().getItem(i);
				// An attribute whose AttributeDef also appears in the direct super class's list is
				// left to that super class; only the direct super is checked.
				if (isHerited(attributeDef,classDefOld.getSuperName(),mapName)) continue;
				com.quavanex.catjsystem.catjsyreplica.AttributeType dsType = convert(attributeDef.getAttributeType());
				com.quavanex.catjsystem.catjsyreplica.AttributeDef attributeNew = new com.quavanex.catjsystem.catjsyreplica.AttributeDef(attributeDef.getAttributeName(),dsType);
                attributeNew.setMultiValuation(attributeDef.isMultiValuated());
				// Aggregation is carried only for relationships: composition mode is on exactly
				// when the old aggregation type is Composition.
				if (attributeDef.getAttributeType()==AttributeType.Relationship) attributeNew.setCompositionMode((attributeDef.getAggregationType()==AggregationType.Composition));
				if (attributeDef.getLength()!=-1) attributeNew.setLength(attributeDef.getLength());

				//Attribute Properties
				com.quavanex.catjsystem.catjsyreplica.Property property=new com.quavanex.catjsystem.catjsyreplica.Property("GeneralProperties");
				transferMetaAttributes(attributeDef,property);
				if (property.getPropertyFields().Length>0) attributeNew.addProperty(property);
				classDefNew.getAttributes().add(attributeNew);
				
				//Debug
				if (mapAttributionNewToOld[attributeDef]!=null) throw new java.lang.RuntimeException(attributeDef.getAttributeName()+" belongs to several ClassDef");
				mapAttributionNewToOld.Add(attributeDef,attributeNew);
			}
		}

		//Third step of treatment
		ModelSet modelSet = iOld.getModels();
		System.Collections.Hashtable mapInstancesOldToNew=new System.Collections.Hashtable();
		System.Collections.Hashtable mapInstancesNewToOld=new System.Collections.Hashtable();
		for (int i = 0 ; i < modelSet.getCount() ; i++)
		{
			com.quavanex.pprgenericws.pprreplica.ClassDef lClassDefOld = modelSet.getItem(i).getClassDef();
			// group lists the new ClassDefs of the class's super chain from the root down to the
			// class itself, because each Insert(0, ...) puts the super in front. Example: for C
			// extends B extends A it ends as [A', B', C'].
			System.Collections.ArrayList group=new System.Collections.ArrayList();
			com.quavanex.pprgenericws.pprreplica.ClassDef lClassDefOldTemp=lClassDefOld;
			while (true)
			{
				group.Insert(0,mapOldNew[lClassDefOldTemp]);
				string lSuperName=lClassDefOldTemp.getSuperName();
				if (lSuperName==null || lSuperName.Length==0) break;
				lClassDefOldTemp=(com.quavanex.pprgenericws.pprreplica.ClassDef)mapName[lSuperName];
			}

			InstanceSet lInstanceSet = modelSet.getItem(i).getInstances();
			for (int j = 0 ; j < lInstanceSet.getCount() ; j ++ )
			{
				com.quavanex.pprgenericws.pprreplica.Instance instanceOld = lInstanceSet.getItem(j);
				// Deleted old instances get no new instance.
				if (instanceOld.isDeleted())continue;
				
				com.quavanex.catjsystem.catjsyreplica.Instance replicaInstance=null;
				// The root piece is created from the root ClassDef, and each next piece extends
				// the previous one. mapInstancesOldToNew keeps only the root piece, while
				// mapInstancesNewToOld maps every piece back to the old instance.
				for (int ii=0;ii<group.Count;ii++)
				{
					com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=(com.quavanex.catjsystem.catjsyreplica.ClassDef)group[ii];
					if (replicaInstance==null)
					{
						replicaInstance=classDefNew.createInstance();
						mapInstancesOldToNew[instanceOld]=replicaInstance;
					}
					else
						replicaInstance=classDefNew.createInstance(replicaInstance);
	 
					mapInstancesNewToOld[replicaInstance]=instanceOld;
				}	
			}
		}


		//Fourth step of treatment : There may be some orphans
		System.Collections.ArrayList orphans = new System.Collections.ArrayList();
		// Composed instances are collected into a list first and created afterwards, because
		// adding to mapInstancesOldToNew while its Keys are enumerated would make the enumerator
		// throw.
		System.Collections.IEnumerator instanceEnum = mapInstancesOldToNew.Keys.GetEnumerator();
		while (instanceEnum.MoveNext())
		{
			Instance instance=(Instance)instanceEnum.Current;
			getOrphanInstances(instance,orphans);
		}
		// toDel keeps the root piece of every chain made for a composed instance; these pieces are
		// removed from their class's InstanceSet after all values are filled.
		System.Collections.ArrayList toDel = new System.Collections.ArrayList();
		instanceEnum = orphans.GetEnumerator();
		while (instanceEnum.MoveNext())
		{
			// An instance reached through several compositions is in the list once per path. It
			// gets one chain per occurrence, and the map keeps the last one, replacing any entry
			// made in step three.
			Instance instance=(Instance)instanceEnum.Current;
			ArrayList group=new System.Collections.ArrayList();
            // This is the same root-to-class chain as in step three.
            com.quavanex.pprgenericws.pprreplica.ClassDef lClassDefOldTemp=instance.getClassDef();
			while (true)
			{
                group.Insert(0, mapOldNew[lClassDefOldTemp]);
				string lSuperName=lClassDefOldTemp.getSuperName();
				if (lSuperName==null || lSuperName.Length==0) break;
				lClassDefOldTemp=(com.quavanex.pprgenericws.pprreplica.ClassDef)mapName[lSuperName];
			}

			com.quavanex.catjsystem.catjsyreplica.Instance replicaInstance=null;
			for (int ii=0;ii<group.Count;ii++)
			{
				com.quavanex.catjsystem.catjsyreplica.ClassDef classDefNew=(com.quavanex.catjsystem.catjsyreplica.ClassDef)group[ii];
				if (replicaInstance==null)
				{
					replicaInstance=classDefNew.createInstance();
					mapInstancesOldToNew[instance]=replicaInstance;
					toDel.Add(replicaInstance);
				}
				else
					replicaInstance=classDefNew.createInstance(replicaInstance);

				mapInstancesNewToOld[replicaInstance]=instance;
			}
		}

		//Fifth step of treatment : Fill instances
		System.Collections.IEnumerator newInstanceEnum = mapInstancesNewToOld.Keys.GetEnumerator();
		// Every piece of every chain is filled from its old instance. Each attribute listed by the
		// piece's new ClassDef is looked up by name in the old class and copied only when the old
		// instance has a value for it.
		while (newInstanceEnum.MoveNext())
		{
			com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=(com.quavanex.catjsystem.catjsyreplica.Instance)newInstanceEnum.Current;
			Instance instanceOld=(Instance)mapInstancesNewToOld[instanceNew];
			com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributesNew=instanceNew.getClassDef().getAttributes();
			AttributeDefList attributesOld=instanceOld.getClassDef().getAttributes();
			for (int index=0;index<attributesNew.getCount();index++)
			{
				AttributeDef attributeOld=attributesOld.getItem(attributesNew.getItem(index).getName());
				string name=attributeOld.getAttributeName();
				if (instanceOld.isValuated(name))
					if (attributeOld.getAttributeType()==AttributeType.Relationship)
					{
						// Composition mode is switched off on the shared new AttributeDef for this
						// one setValue call and switched back on right after it, so only this call
						// runs with the flag off.
						bool lComposition=false;
						if (attributesNew.getItem(index).isCompositionMode())
						{
							attributesNew.getItem(index).setCompositionMode(false);
							lComposition=true;
						}
						
						if (attributeOld.isMultiValuated())
						{
							Instance[] instancesOldMulti=(Instance[])instanceOld.getValue(name);
							com.quavanex.catjsystem.catjsyreplica.Instance[] instancesNewMulti=new com.quavanex.catjsystem.catjsyreplica.Instance[instancesOldMulti.Length];
							// A target is resolved to its root piece through mapInstancesOldToNew
							// and then to the leaf of its chain by getLeaf, so references point to
							// the most derived piece; an unmapped target gives null.
							for (int k=0;k<instancesOldMulti.Length;k++) instancesNewMulti[k]=getLeaf((com.quavanex.catjsystem.catjsyreplica.Instance)mapInstancesOldToNew[instancesOldMulti[k]]);
							instanceNew.setValue(index,instancesNewMulti);
						}
						else
							instanceNew.setValue(index,getLeaf((com.quavanex.catjsystem.catjsyreplica.Instance)mapInstancesOldToNew[instanceOld.getValue(name)])); 

						if (lComposition) attributesNew.getItem(index).setCompositionMode(true);
					}
					else
						instanceNew.setValue(index,instanceOld.getValue(name));
			}
		}

		// A second pass writes each composition relationship value back onto itself now that
		// composition mode is on again for every attribute, so each composition value has also
		// been set once with the flag on.
		newInstanceEnum = mapInstancesNewToOld.Keys.GetEnumerator();
		while (newInstanceEnum.MoveNext())
		{
			com.quavanex.catjsystem.catjsyreplica.Instance instanceNew=(com.quavanex.catjsystem.catjsyreplica.Instance)newInstanceEnum.Current;
			com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributesNew=instanceNew.getClassDef().getAttributes();
			int lLengthAttributesNew = attributesNew.getCount();
			for (int i=0;i<lLengthAttributesNew;i++) 
				if (attributesNew.getItem(i).getAttributeType()==com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship && attributesNew.getItem(i).isCompositionMode())
					instanceNew.setValue(i,instanceNew.getValue(i));
		}

		// The root pieces of the chains made for composed instances are removed from their
		// ClassDef's InstanceSet last, after they have served as values above.
		instanceEnum = toDel.GetEnumerator();
		while (instanceEnum.MoveNext())
		{
			com.quavanex.catjsystem.catjsyreplica.Instance instance=(com.quavanex.catjsystem.catjsyreplica.Instance)instanceEnum.Current;
			com.quavanex.catjsystem.catjsyreplica.InstanceSet instances=instance.getClassDef().getInstances();
			instances.remove(instance);
		}
		return replicaNew;
	}

	/// <summary>
	/// Returns null for null and the instance itself when it has no related instances. Otherwise it
	/// returns the single leaf of its chain from getLeaves; more than one leaf, or none, raises
	/// "Multiple independant extensions".
	/// </summary>
	private static com.quavanex.catjsystem.catjsyreplica.Instance getLeaf(com.quavanex.catjsystem.catjsyreplica.Instance iInstanceNew)
	{
		if (iInstanceNew==null) return null;
		com.quavanex.catjsystem.catjsyreplica.Instance instance=null;
		com.quavanex.catjsystem.catjsyreplica.Instance[] group=iInstanceNew.getRelatedInstances();
		if (group.Length==0) instance=iInstanceNew;
		else
		{
			com.quavanex.catjsystem.catjsyreplica.Instance[] groupX =new com.quavanex.catjsystem.catjsyreplica.Instance[group.Length+1];
			groupX[0]=iInstanceNew;
			for (int ii=0;ii<group.Length;ii++) groupX[ii+1]=group[ii];
			groupX=getLeaves(groupX);
			if (groupX.Length!=1) throw new java.lang.RuntimeException("Multiple independant extensions");
			instance=groupX[0];
		}
		return instance;
	}

	/// <summary>
	/// Adds to iCollect every instance reached from iInstanceOld through valuated composition
	/// relationships, depth-first, with each instance added before the instances it composes. Plain
	/// relationships that are not compositions are not followed.
	/// </summary>
	private static void getOrphanInstances(Instance iInstanceOld,System.Collections.ArrayList iCollect)
	{
		for (int i=0;i<iInstanceOld.getClassDef().getAttributes().getCount();i++)
		{
			if(iInstanceOld.isValuated(i))
			{
				AttributeDef attributeDef=iInstanceOld.getClassDef().getAttributes().getItem(i);
				if ((attributeDef.getAttributeType()==AttributeType.Relationship) && (attributeDef.getAggregationType()==AggregationType.Composition))
					if (attributeDef.isMultiValuated())
					{
                        // casting from Object to Instance[] or Instance, second may hide an error, cf. java Code
						Instance[] compo=(Instance[])iInstanceOld.getValue(i);
						for (int j=0;j<compo.Length;j++)
						{
							iCollect.Add(compo[j]);
							getOrphanInstances(compo[j],iCollect);
						}
					}
					else
					{
						iCollect.Add(iInstanceOld.getValue(i));
						getOrphanInstances((Instance)iInstanceOld.getValue(i),iCollect);
					}
			}
		}
	}

	/// <summary>
	/// Tells whether the same AttributeDef appears in the attribute list of the direct super class
	/// named lSuperName; a class without a super name never inherits. lSuperName must be a key of
	/// iMapName, which step two of fromOldToNew has already checked for every non-root class.
	/// </summary>
	private static bool isHerited(AttributeDef iAttributeDef,string lSuperName,System.Collections.Hashtable iMapName)
	{
		if (lSuperName==null || lSuperName.Length==0) return false;
		ClassDef lClassDefOld=(ClassDef)iMapName[lSuperName];
		int position=lClassDefOld.getAttributes().indexOf(iAttributeDef);
		return (position!=-1);
	}


	//_____________________________ -- utilities -- _________________________________//


	// Transfer meta information from new ClassDef to old ClassDef
	private static void transferMetaAttributes(com.quavanex.catjsystem.catjsyreplica.ClassDef iClassNew,ClassDef iClassOld)
	{
		// Only the first property named "GeneralProperties" is read; any other property of the new
		// class is ignored.
		com.quavanex.catjsystem.catjsyreplica.Property[] properties=iClassNew.getProperties();
		for (int i=0;i<properties.Length;i++)
			if (properties[i].getPropertyName().Equals("GeneralProperties")) 
			{transferMetaAttributes(properties[i],iClassOld);break;}
	}


	//iterates on Property fields for feeding old attribute with new attribute's properties
	private static void transferMetaAttributes(com.quavanex.catjsystem.catjsyreplica.AttributeDef iAttributeNew,AttributeDef iAttributeOld)
	{
		// As for classes, only the first "GeneralProperties" property of the attribute is
		// transferred.
		com.quavanex.catjsystem.catjsyreplica.Property[] properties=iAttributeNew.getProperties();
		for (int i=0;i<properties.Length;i++)
			if (properties[i].getPropertyName().Equals("GeneralProperties"))
			{transferMetaAttributes(properties[i],iAttributeOld);break;}	
	}


	//iterates on Property fields for feeding old Classdef with new Classdef's properties
	private static void transferMetaAttributes(com.quavanex.catjsystem.catjsyreplica.Property iProperty,ClassDef iClassOld)
	{
		//transfer Properties in classDefOld
		com.quavanex.catjsystem.catjsyreplica.PropertyField[] fields = iProperty.getPropertyFields();
		// A field is applied only when its name, value type and multivaluation all match what the
		// old setter takes; any other field is skipped without error. Boolean and integer values
		// are unboxed from the java.lang wrappers. ClassType and SoftwareVisibility strings are
		// parsed by their FromXsd helpers.
		for (int j=0;j<fields.Length;j++)
		{
			if (fields[j].getName().Equals("UUID") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
				iClassOld.setUuid((string)fields[j].getValue());
			else
				if (fields[j].getName().Equals("Abstract") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean  && !fields[j].isMultiValuated())
					iClassOld.setAbstract(((java.lang.Boolean)fields[j].getValue()).booleanValue());
				else
					if (fields[j].getName().Equals("Extensibility") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean  && !fields[j].isMultiValuated())
						iClassOld.setExtensibility(((java.lang.Boolean)fields[j].getValue()).booleanValue());
					else
						if (fields[j].getName().Equals("Persistency") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean  && !fields[j].isMultiValuated())
							iClassOld.setPersistency(((java.lang.Boolean)fields[j].getValue()).booleanValue());
						else
							if (fields[j].getName().Equals("CAAComment") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
								iClassOld.setCAAComment((string)fields[j].getValue());
							else
								if (fields[j].getName().Equals("CAADerivability") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
									iClassOld.setCAADerivability((string)fields[j].getValue());
								else
									if (fields[j].getName().Equals("ClassType") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
										iClassOld.setClassType(ClassType.getClassTypeFromXsd((string)fields[j].getValue()));
									else
										if (fields[j].getName().Equals("ScopeNames") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && fields[j].isMultiValuated())
											iClassOld.setScopeNames((String[])fields[j].getValue());
										else
											if (fields[j].getName().Equals("SoftwareVisibility") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
												iClassOld.setSoftwareVisibility(Visibility.getVisibilityFromXsd((string)fields[j].getValue()));
											else
												if (fields[j].getName().Equals("SuperRef") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
													iClassOld.setSuperRef((string)fields[j].getValue());
												else
													if (fields[j].getName().Equals("XsdNumber") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Integer  && !fields[j].isMultiValuated())
														iClassOld.setXsdNumber(((java.lang.Integer)fields[j].getValue()).intValue());           
		}	    
	}



	//iterates on Property fields for feeding old attribute with new attribute's properties
	private static void transferMetaAttributes(com.quavanex.catjsystem.catjsyreplica.Property iProperty,AttributeDef iAttributeOld)
	{
		//transfer Properties in attributeOld
		com.quavanex.catjsystem.catjsyreplica.PropertyField[] fields = iProperty.getPropertyFields();
		// The same matching rule holds for attribute metadata, and unknown fields are ignored.
		// TargetNames and TargetRefs are the multivalued fields and are read as string arrays.
		for (int j=0;j<fields.Length;j++)
		{
			if (fields[j].getName().Equals("UUID") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
				iAttributeOld.setUuid((string)fields[j].getValue());
			else
				if (fields[j].getName().Equals("AccessMode") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
					iAttributeOld.setAccessMode(AccessMode.getAccessModeFromXsd((string)fields[j].getValue()));
				else
					if (fields[j].getName().Equals("Mandatory") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean  && !fields[j].isMultiValuated())
						iAttributeOld.setMandatory(((java.lang.Boolean)fields[j].getValue()).booleanValue());
					else
						if (fields[j].getName().Equals("Unicity") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean  && !fields[j].isMultiValuated())
							iAttributeOld.setUnicity(((java.lang.Boolean)fields[j].getValue()).booleanValue());
						else
							if (fields[j].getName().Equals("CAAComment") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
								iAttributeOld.setCAAComment((string)fields[j].getValue());
							else
								if (fields[j].getName().Equals("SoftwareVisibility") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && !fields[j].isMultiValuated())
									iAttributeOld.setSoftwareVisibility(Visibility.getVisibilityFromXsd((string)fields[j].getValue()));
								else
									if (fields[j].getName().Equals("TargetNames") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && fields[j].isMultiValuated())
										iAttributeOld.setTargetNames((String[])fields[j].getValue());
									else
										if (fields[j].getName().Equals("TargetRefs") && fields[j].getType()==com.quavanex.catjsystem.catjsyreplica.ValueType.String  && fields[j].isMultiValuated())
											iAttributeOld.setTargetRefs((String[])fields[j].getValue());
		}
	}

	//iterates on Classdef's attribute for feeding the new Property 
	private static void transferMetaAttributes(ClassDef iClassOld, com.quavanex.catjsystem.catjsyreplica.Property iProperty)
	{
		//transfer Properties in classNew
		Object property = null;
		// Writes one field per old class value that is set: strings and arrays when non-null,
		// booleans only when true, and XsdNumber only when it is not -1. A false flag therefore
		// produces no field, and reading it back leaves that setter uncalled.
		com.quavanex.catjsystem.catjsyreplica.PropertyField field = null;
		property = iClassOld.getUuid();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("UUID",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		if (iClassOld.isAbstract())
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("Abstract",com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean,false);
			field.setValue(java.lang.Boolean.TRUE);
			iProperty.addField(field);
		}
		if (iClassOld.isExtensible())
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("Extensibility",com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean,false);
			field.setValue(java.lang.Boolean.TRUE);
			iProperty.addField(field);
		}
		if (iClassOld.isPersistent())
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("Persistency",com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean,false);
			field.setValue(java.lang.Boolean.TRUE);
			iProperty.addField(field);
		}
		property = iClassOld.getCAAComment();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("CAAComment",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		property = iClassOld.getCAADerivability();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("CAADerivability",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		ClassType property2 = iClassOld.getClassType();
		if (property2!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("ClassType",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			// ClassType is stored as its ToString text, which fromNewToOld reads back with
			// ClassType.getClassTypeFromXsd.
			field.setValue(property2.ToString());
			iProperty.addField(field);
		}
		property = iClassOld.getScopeNames();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("ScopeNames",com.quavanex.catjsystem.catjsyreplica.ValueType.String,true);
			field.setValue(property);
			iProperty.addField(field);
		}
		Visibility property3 = iClassOld.getSoftwareVisibility();
		if (property3!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("SoftwareVisibility",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property3.ToString());
			iProperty.addField(field);
		}
		property = iClassOld.getSuperRef();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("SuperRef",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		if (iClassOld.getXsdNumber()!=-1)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("XsdNumber",com.quavanex.catjsystem.catjsyreplica.ValueType.Integer,false);
			field.setValue(new java.lang.Integer((iClassOld.getXsdNumber())));
			iProperty.addField(field);
		}
	}

	//iterates on old attribute's meta attributes for feeding the new Property 
	private static void transferMetaAttributes(AttributeDef iAttributeOld, com.quavanex.catjsystem.catjsyreplica.Property iProperty)
	{
		//transfer Properties in attributeNew
		Object property = null;
		// Attribute metadata follows the same rule: references are written when non-null, Unicity
		// and Mandatory only when true, and AccessMode and SoftwareVisibility as their ToString
		// text.
		com.quavanex.catjsystem.catjsyreplica.PropertyField field = null;
		property = iAttributeOld.getUuid();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("UUID",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		AccessMode property2 = iAttributeOld.getAccessMode();
		if (property2!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("AccessMode",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property2.ToString());
			iProperty.addField(field);
		}
		if (iAttributeOld.isUnique())
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("Unicity",com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean,false);
			field.setValue(java.lang.Boolean.TRUE);
			iProperty.addField(field);
		}
		if (iAttributeOld.isMandatory())
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("Mandatory",com.quavanex.catjsystem.catjsyreplica.ValueType.Boolean,false);
			field.setValue(java.lang.Boolean.TRUE);
			iProperty.addField(field);
		}
		property = iAttributeOld.getCAAComment();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("CAAComment",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property);
			iProperty.addField(field);
		}
		Visibility property3 = iAttributeOld.getSoftwareVisibility();
		if (property3!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("SoftwareVisibility",com.quavanex.catjsystem.catjsyreplica.ValueType.String,false);
			field.setValue(property3.ToString());
			iProperty.addField(field);
		}
		property = iAttributeOld.getTargetNames();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("TargetNames",com.quavanex.catjsystem.catjsyreplica.ValueType.String,true);
			field.setValue(property);
			iProperty.addField(field);
		}
		property = iAttributeOld.getTargetRefs();
		if (property!=null)
		{
			field=new com.quavanex.catjsystem.catjsyreplica.PropertyField("TargetRefs",com.quavanex.catjsystem.catjsyreplica.ValueType.String,true);
			field.setValue(property);
			iProperty.addField(field);
		}
	}

	/// <summary>
	/// Old XSD type names carry the "xs:" prefix and new ones do not, so this direction adds it.
	/// Example: a new type whose getXsdType gives "date" is looked up as "xs:date".
	/// </summary>
	private static AttributeType convert(com.quavanex.catjsystem.catjsyreplica.AttributeType iType)
	{
		return AttributeType.getAttributeTypeFromXsd("xs:"+iType.getXsdType());
	}

	/// <summary>
	/// This direction drops the first three characters, the "xs:" prefix. The old XSD name must
	/// therefore have at least three characters, or Substring throws ArgumentOutOfRangeException.
	/// </summary>
	private static com.quavanex.catjsystem.catjsyreplica.AttributeType convert(AttributeType iType)
	{
		return com.quavanex.catjsystem.catjsyreplica.AttributeType.getAttributeTypeFromXsd(iType.getXsdType().Substring(3));
	}

	/// <summary>
	/// Returns the members whose class is an extension and is not extended by another member's
	/// class, comparing ClassDefs by reference. Example: [a of A, b of B extends A, c of C extends
	/// B] gives [c], because A is no extension and C extends B. Sibling extensions B and D of A
	/// give two results, and a group without extensions gives none; callers treat both as errors.
	/// </summary>
	private static com.quavanex.catjsystem.catjsyreplica.Instance[] getLeaves(com.quavanex.catjsystem.catjsyreplica.Instance[] iGroup)
	{
		System.Collections.ArrayList vect=new System.Collections.ArrayList();
		for (int i=0;i<iGroup.Length;i++)
		{
			com.quavanex.catjsystem.catjsyreplica.ClassDef classDef=iGroup[i].getClassDef();
			if (classDef.isAnExtension())
			{
				bool found=false;
				for (int j=0;j<iGroup.Length;j++)
					if (iGroup[j].getClassDef().isAnExtension() && (iGroup[j].getClassDef().getExtendedClassDef()==classDef))
					{found=true;break;}
				if (!found) vect.Add(iGroup[i]);
			}
		}

		com.quavanex.catjsystem.catjsyreplica.Instance[] array = new com.quavanex.catjsystem.catjsyreplica.Instance[vect.Count];
		vect.CopyTo(array);
		return array;
	}
}
}
