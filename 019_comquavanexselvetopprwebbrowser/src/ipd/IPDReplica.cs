/*
 * Wraps a Replica and keeps two tables keyed by class name: the class definitions, and for each
 * class a table of IPDInstance wrappers keyed by the value of their "instanceid" attribute. The
 * constructor loads every class already in the replica, and createClassDef and createIPDInstance
 * add new ones to the replica and to both tables. Attributes are found by a linear scan of a
 * class's attribute list by name, and getValue and setValue resolve the attribute first and then
 * delegate to the IPDInstance. The cross-class lookups enumerate the cached per-class tables.
 * getIPDInstancesInTree follows "relation_" attributes outward from the "startobjects" class,
 * using the shared _treeVisited table so that cycles end.
 */
using System;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.pprgenericws;
namespace com.quavanex.selveto.pprwebbrowser.ipd{

//============================================================
// Represents a IPD replica from which and to which IPD
// instances are created and delete. Currently a replica is
// defined by series of Hashtable which hold per class defintion
// one Hashtable containing the instances to this class
// defintion. The key of the Hashtable is the ID of the instance
// and the object corresponding to the ID is an IPDInstance.
//============================================================
public class IPDReplica : System.Object
{
  
  //------------------------------------------------------------
  // Attributes 
  //------------------------------------------------------------
  private Replica _replica;
  /// <summary>
  /// Class name to ClassDef. Filled by the constructor and createClassDef. getAttribute,
  /// hasAttribute, createAttribute and removeAttribute cast from it and expect the name to be
  /// present.
  /// </summary>
  private java.util.Hashtable _allClassDefs;
  /// <summary>
  /// Class name to a Hashtable of ID to IPDInstance. addInstance can create an entry here for a
  /// name that has no entry in _allClassDefs.
  /// </summary>
  private java.util.Hashtable _allClassDefIPDInstances;
  // IDs of the instances already walked by the current getIPDInstancesInTree call.
  private java.util.Hashtable _treeVisited;

  //------------------------------------------------------------
  // Constructeur
  //------------------------------------------------------------
  public IPDReplica(Replica iReplica){
     // Each existing class is registered by addClassDefInternal, which also wraps and indexes that
     // class's current instances by ID.
     _replica = iReplica;
    _allClassDefs = new java.util.Hashtable();
    _allClassDefIPDInstances = new java.util.Hashtable();
    ClassDefSet allClassDefs = iReplica.getClasses();
    for(int i=0; i<allClassDefs.getCount();i++){
      ClassDef aClassDef = allClassDefs.getItem(i);
      addClassDefInternal(aClassDef);
    }
  }   

  //------------------------------------------------------------
  // getProperty 
  //------------------------------------------------------------
  public virtual System.Object getProperty(System.String iPropertyName, Element iElement){ 
    // Returns null whatever the arguments, and createProperty below has an empty body.
    return null;
  }

  //------------------------------------------------------------
  // createProperty 
  //------------------------------------------------------------
  public virtual void createProperty(System.String iPropertyName,
                                       Element iElement, 
                                       System.Object iProperty){ 
  }


  //------------------------------------------------------------
  // getClassDef 
  //------------------------------------------------------------
  public virtual ClassDef getClassDef(System.String iClassName){ 
    // Returns null for an unregistered name. Both createClassDef overloads rely on that null to
    // decide whether to create the class.
    return (ClassDef) _allClassDefs.get(iClassName);
  }

  //------------------------------------------------------------
  // getClassDefs 
  //------------------------------------------------------------
  public virtual ClassDefSet getClassDefs(){ 
    // Reads the set from the wrapped replica, not from the local _allClassDefs table.
    return _replica.getClasses();
  }


  //------------------------------------------------------------
  // createClassDef 
  //------------------------------------------------------------
  public virtual ClassDef createClassDef(System.String iClassDefName){ 
    // Get-or-create: an already registered class is returned as is, and no "instanceid" attribute
    // is added to it.
    ClassDef aClassDef = getClassDef(iClassDefName);
    if (aClassDef == null){
      aClassDef = _replica.createClassDef(iClassDefName);  
      // Registration must come before createAttribute below, because createAttribute looks the
      // class up in _allClassDefs by name. Without it the lookup yields null and calling
      // getAttributes on it throws a NullReferenceException.
      _allClassDefs.put(iClassDefName, aClassDef);

      // A new class starts with an empty instance table, so createIPDInstance can be used for it
      // at once.
      _allClassDefIPDInstances.put(iClassDefName, new java.util.Hashtable());

      //Create ID Attribute
      createAttribute(iClassDefName, "instanceid", AttributeType.String);
    }
    return aClassDef;
  }

  //------------------------------------------------------------
  // createClassDef 
  //------------------------------------------------------------
  public virtual ClassDef createClassDef(System.String iClassDefName,
                                         ClassDef iClassToCopy){ 
    // Like the single-name overload, but it copies attributes and properties from iClassToCopy and
    // adds no "instanceid" of its own. The copy has that attribute only if the source class has
    // it.
    ClassDef aClassDef = getClassDef(iClassDefName);
    if (aClassDef == null){
      aClassDef = _replica.createClassDef(iClassDefName);  

      _allClassDefs.put(iClassDefName, aClassDef);

      _allClassDefIPDInstances.put(iClassDefName, new java.util.Hashtable());
      // Copy the attributes
      AttributeDefList aAttList = iClassToCopy.getAttributes();
      // Each attribute is rebuilt by name, type and multi-valuation through createAttribute, which
      // keeps any attribute of the same name that the new class already has.
      for (int i = 0; i < aAttList.getCount(); i++)
      {
        AttributeDef aAttDef = aAttList.getItem(i);
        AttributeDef aNewAttribute = createAttribute(iClassDefName, aAttDef.getName(), aAttDef.getAttributeType());
        aNewAttribute.setMultiValuation(aAttDef.isMultiValuated());
      }

      // Copy the properties
      foreach (Property aProperty in iClassToCopy.getProperties())
      {
        // Make a copy of the property
        Property aPropertyCopy = new Property(aProperty.getPropertyName());
        // Copy the property fields
        foreach (PropertyField aField in aProperty.getPropertyFields())
        {
          // Create a copy of the field
          PropertyField aFieldCopy = new PropertyField(aField.getName(),
                                                       aField.getType(),
                                                       aField.isMultiValuated());
          // Set the field value
          aFieldCopy.setValue(aField.getValue());
          // Add the field to the copy of the property
          aPropertyCopy.addField(aFieldCopy);
        }
        // Add the copy of the property to the new object
        aClassDef.addProperty(aPropertyCopy);

      } 

    }
    return aClassDef;
  }

  //------------------------------------------------------------
  // getAttribute 
  //------------------------------------------------------------
  public virtual AttributeDef getAttribute(System.String iClassDefName, 
                                           System.String iAttributeName) {
    // Exact, case-sensitive match, and the first match wins. For an unregistered class name
    // aClassDef is null and the loop's first getAttributes call throws a NullReferenceException.
    ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
    for(int i=0; i < aClassDef.getAttributes().getCount(); i++){
      if (iAttributeName.Equals(aClassDef.getAttributes().getItem(i).getName()) == true) {
          return aClassDef.getAttributes().getItem(i);
      }
    }
    // Callers such as createAttribute, getID and the tree walk catch this exception to tell that
    // an attribute is missing.
    throw new PPRReplicaAttributeNotFoundException(iAttributeName);
  }

  //------------------------------------------------------------
  // hasAttribute 
  //------------------------------------------------------------
  public virtual bool hasAttribute(System.String iClassDefName,
                                       System.String iAttributeName) {
    // Same scan as getAttribute, but it returns false instead of throwing when no attribute
    // matches.
    ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
    for(int i=0; i < aClassDef.getAttributes().getCount(); i++){
      if (iAttributeName.Equals(aClassDef.getAttributes().getItem(i).getName()) == true) {
          return true;
      }
    }
    return false;
  }

  //------------------------------------------------------------
  // createAttribute 
  //------------------------------------------------------------
  public virtual AttributeDef createAttribute(System.String iClassDefName,
                                              System.String iAttributeName,
                                              AttributeType iAttributeType) { 
    // Get-or-create by name. If an attribute with that name exists, it is returned even when its
    // type differs from iAttributeType. For example, calling createAttribute("x", "instanceid",
    // AttributeType.String) twice returns the same AttributeDef.
    ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
    AttributeDef aAttDef = null;
    try{
     aAttDef = getAttribute(iClassDefName, iAttributeName);
    }catch (PPRReplicaAttributeNotFoundException){
      aAttDef = new AttributeDef(iAttributeName, iAttributeType);
      aClassDef.getAttributes().add(aAttDef);
    }
    return aAttDef;
  }

  //------------------------------------------------------------
  // getIPDInstanceFromClass 
  //------------------------------------------------------------
  public virtual IPDInstance getIPDInstanceFromClass(System.String iClassDefName,
                                                       System.String iID){ 
    // Looks only in the cached wrappers and not in the replica's instance set. It returns null for
    // an unknown class or an unknown ID.
    java.util.Hashtable aInstancesForClassDef = (java.util.Hashtable) _allClassDefIPDInstances.get(iClassDefName);
    if (aInstancesForClassDef == null){
      return null;
    }
    return (IPDInstance) aInstancesForClassDef.get(iID);
  }

  //------------------------------------------------------------
  // getIPDInstancesFromClass 
  //------------------------------------------------------------
  public virtual IPDInstance[] getIPDInstancesFromClass(System.String iClassDefName){ 
    // Builds new wrappers over the replica's instances on each call instead of returning the
    // cached ones. It returns null for an unregistered class and an empty array for a class with
    // no instances.
    ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
    if(aClassDef == null){
      return null;
    }
    IPDInstance[] aReturn = new IPDInstance[0];
    InstanceSet aInstSet = aClassDef.getInstances();
    aReturn = new IPDInstance[aInstSet.getCount()];
    for(int i = 0; i < aInstSet.getCount(); i++){
      aReturn[i] = new IPDInstance(this, aInstSet.getItem(i));
    }
    return aReturn;
  }

  //------------------------------------------------------------
  // createIPDInstance 
  //------------------------------------------------------------
  public virtual IPDInstance createIPDInstance(System.String iClassDefName,
                                                 System.String iID){ 
    // Get-or-create by ID within one class. An unregistered class gives null rather than being
    // created.
    java.util.Hashtable aInstancesForClassDef = (java.util.Hashtable) _allClassDefIPDInstances.get(iClassDefName);
    if (aInstancesForClassDef == null){
      return null;
    }
    IPDInstance aInst = (IPDInstance) aInstancesForClassDef.get(iID);
    if (aInst == null){
     ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
     // A new Instance is made in the replica and cached under iID before its ID is written. setID
     // ignores a missing "instanceid", so in a class without that attribute the wrapper is still
     // cached under iID while the instance itself holds no ID.
     aInst = new IPDInstance(this, aClassDef.createInstance());
     aInstancesForClassDef.put(iID, aInst);
     setID(aInst, iID);
    }
    return aInst;
  }

  //------------------------------------------------------------
  // createIPDInstance 
  //------------------------------------------------------------
  public virtual IPDInstance createIPDInstance(Instance iInstance){ 
    if (iInstance == null)
      return null;

    // Goes through the keyed overload. If a wrapper for this ID is already cached, that wrapper is
    // returned; otherwise a new Instance is created in the replica with the same ID, instead of
    // iInstance being wrapped.
    ClassDef aClassDef = iInstance.getClassDef();
    System.String aID = getID(iInstance);
    return createIPDInstance(aClassDef.getName(), aID);
  }

  //------------------------------------------------------------
  // getID 
  //------------------------------------------------------------
  public virtual System.String getID(IPDInstance iIPDInstance){ 
    System.String aReturn = null;
    try{
     // The ID is the "instanceid" attribute value converted with ToString.
     System.Object aValue = this.getValue(iIPDInstance, "instanceid");
     if (aValue != null) {
      aReturn = aValue.ToString();
     }else{
      // When the value is null, the class name is written to the console and null is returned.
      System.Console.Out.WriteLine(iIPDInstance.getClassDef().getName());
     }
    }catch(PPRReplicaAttributeNotFoundException aException){
     // When the class has no "instanceid" attribute, the stack trace is printed and null is
     // returned.
     aException.printStackTrace();
     // Ignore error
    }
    return aReturn;
  }

  //------------------------------------------------------------
  // getID 
  //------------------------------------------------------------
  public virtual System.String getID(Instance iInstance){ 
    // The wrapper is only temporary, used to reach getValue, and it is not cached.
    IPDInstance aInst = new IPDInstance(this, iInstance);
    return getID(aInst);
  }

  //------------------------------------------------------------
  // setID 
  //------------------------------------------------------------
  public virtual void setID(IPDInstance iIPDInstance, System.String iID){ 
    try{
     // A missing "instanceid" attribute is printed and ignored, so the caller cannot tell whether
     // the ID was stored.
     this.setValue(iIPDInstance, "instanceid", iID);
    }catch(PPRReplicaAttributeNotFoundException aException){
     aException.printStackTrace();
     // Ignore error
    }
  }

  //------------------------------------------------------------
  // getValue 
  //------------------------------------------------------------
  public virtual System.Object getValue(IPDInstance iIPDInstance, 
                                        System.String iAttributeName) { 
    // The name is resolved on the instance's own class and throws
    // PPRReplicaAttributeNotFoundException when absent. For "relation_" and "relationobjecttarget"
    // attributes, the tree walk casts the returned value to IPDInstance[].
    AttributeDef aAttDef = getAttribute(iIPDInstance.getClassDef().getName(), iAttributeName);
    return iIPDInstance.getValue(aAttDef);
  }

  //------------------------------------------------------------
  // setValue 
  //------------------------------------------------------------
  public virtual void setValue(IPDInstance iIPDInstance, System.String iAttributeName, System.Object iValue) { 
    // Throws like getValue when the attribute is missing, before anything is written.
    AttributeDef aAttDef = getAttribute(iIPDInstance.getClassDef().getName(), iAttributeName);
    iIPDInstance.setValue(aAttDef, iValue);
  }

  //------------------------------------------------------------
  // addInstance 
  //------------------------------------------------------------
  public virtual void addInstance(ClassDef iClassDef, Instance iInst){ 
    System.String aClassDefName = iClassDef.getName();
    // Delegates by class name only; the ClassDef itself is not registered in _allClassDefs.
    addInstance(aClassDefName, iInst);
  }

  //------------------------------------------------------------
  // addInstance 
  //------------------------------------------------------------
  public virtual void addInstance(System.String iClassDefname, 
                                  Instance iInst){ 
    // Creates the per-class table if it is absent, but does not touch _allClassDefs. The instance
    // is indexed under its current ID, so a second instance with the same ID replaces the first
    // wrapper.
    java.util.Hashtable aInstancesForClassDef = (java.util.Hashtable) _allClassDefIPDInstances.get(iClassDefname);
    if (aInstancesForClassDef == null){
      aInstancesForClassDef = new java.util.Hashtable();
      _allClassDefIPDInstances.put(iClassDefname, aInstancesForClassDef);
    }
    IPDInstance aInst = new IPDInstance(this, iInst);
    aInstancesForClassDef.put(getID(aInst), aInst);
  }

  //------------------------------------------------------------
  // getStartIPDInstances 
  //------------------------------------------------------------
  public virtual IPDInstance[] getStartIPDInstances(){ 
    // Wraps the replica's current instances of the "startobjects" class afresh on each call, and
    // returns an empty array when that class is not registered. The tree walk uses the cached
    // table instead.
    IPDInstance[] aReturn = new IPDInstance[0];
    ClassDef aClassDef = (ClassDef) _allClassDefs.get("startobjects");
    if (aClassDef != null){
      InstanceSet aInst = aClassDef.getInstances();
      aReturn = new IPDInstance[aInst.getCount()];
      for(int i = 0; i < aClassDef.getInstances().getCount(); i++){
        aReturn[i] = new IPDInstance(this, aInst.getItem(i));
      }
    }
    return aReturn;
  }

  //------------------------------------------------------------
  // getIPDInstance 
  //------------------------------------------------------------
  public virtual IPDInstance getIPDInstance(System.String iID, System.String iClassDefToExclude) {
         // Returns the first match in the Hashtable's key order, which is not defined. If the same
         // ID exists under several classes, which one is returned is therefore not fixed. With a
         // null exclusion, Equals(null) is false, so no class is skipped.
         java.util.Enumeration aClassDefs = _allClassDefIPDInstances.keys();
    while (aClassDefs.hasMoreElements()) {
               System.String aClassDefName = (System.String)aClassDefs.nextElement();
      if (aClassDefName.Equals(iClassDefToExclude)) continue;
      java.util.Hashtable aInstances = (java.util.Hashtable)_allClassDefIPDInstances.get(aClassDefName);
      IPDInstance inst = (IPDInstance)aInstances.get(iID);
      if (inst != null)
        return inst;
    }
    return null;
  }    

  //------------------------------------------------------------
  // getIPDInstances 
  //------------------------------------------------------------
  public virtual IPDInstance[] getIPDInstances(System.String iID, System.String iClassDefToExclude) {
    // Collects the match from every class except the excluded one, so one ID can give several
    // wrappers, at most one per class.
    java.util.Vector aVect = new java.util.Vector();
    java.util.Enumeration aClassDefs = _allClassDefIPDInstances.keys();
    while (aClassDefs.hasMoreElements()) {
               System.String aClassDefName = (System.String)aClassDefs.nextElement();
      if (aClassDefName.Equals(iClassDefToExclude)) continue;
      java.util.Hashtable aInstances = 
        (java.util.Hashtable)_allClassDefIPDInstances.get(aClassDefName);
      IPDInstance aInst = (IPDInstance)aInstances.get(iID);
      if (aInst != null)
        aVect.addElement(aInst);
    }
    IPDInstance[] aReturn = new IPDInstance[aVect.size()];
    java.util.Enumeration aEnum = aVect.elements();
    int j = 0;
    while (aEnum.hasMoreElements()) {
      aReturn[j++] = (IPDInstance)aEnum.nextElement();
    }
    return aReturn;
  }

  //------------------------------------------------------------
  // getAllIPDInstances 
  //------------------------------------------------------------
  public virtual IPDInstance[] getAllIPDInstances(System.String iModelToExclude) {
    // Returns every cached wrapper of every class whose name differs from iModelToExclude. The
    // order follows Hashtable enumeration.
    java.util.Vector aVect = new java.util.Vector();
    java.util.Enumeration aClassDefs = _allClassDefIPDInstances.keys();
    while (aClassDefs.hasMoreElements()) {
      System.String aClassDefName = (System.String) aClassDefs.nextElement();
      if (aClassDefName.Equals(iModelToExclude)) continue;
      java.util.Hashtable aInstances = (java.util.Hashtable) _allClassDefIPDInstances.get(aClassDefName);
      java.util.Enumeration aInstEnum = aInstances.elements();
      while (aInstEnum.hasMoreElements())
         aVect.addElement(aInstEnum.nextElement());
    }
    IPDInstance[] aReturn = new IPDInstance[aVect.size()];
    java.util.Enumeration aEnum = aVect.elements();
    int j = 0;
    while (aEnum.hasMoreElements()) {
      aReturn[j++] = (IPDInstance)aEnum.nextElement();
    }
    return aReturn;
  }

  //------------------------------------------------------------
  // ipdInstances2Ids 
  //------------------------------------------------------------
  public virtual Identifier[] ipdInstances2Ids(IPDInstance[] iIPDInsts){ 
    // Keeps the input order, one Identifier per instance, each holding the bytes of its ID string.
    // An empty input gives an empty array.
    Identifier[] aReturn = new Identifier[iIPDInsts.Length];
    for (int i=0; i < aReturn.Length; i++) {
      aReturn[i] = new Identifier();
      aReturn[i].setIdentifier(StringImpl.getBytes(getID(iIPDInsts[i])));
    }
    return aReturn;
  }


  //------------------------------------------------------------
  // getIPDInstancesInTree 
  //------------------------------------------------------------
  public virtual IPDInstance[] getIPDInstancesInTree(bool iWithStartInstances,
                                                     bool iWithChildren, 
                                                     bool iWithRelationObjects){ 
    // A new visited table is made for each walk. The private overload reads and writes
    // _treeVisited without creating it, so a walk must start here.
    _treeVisited = new java.util.Hashtable();
    // Start instances are the cached wrappers of "startobjects". If that class is absent, null is
    // passed on and the result is an empty array.
    java.util.Hashtable aInstancesForClassDef = (java.util.Hashtable) _allClassDefIPDInstances.get("startobjects");
    if (aInstancesForClassDef == null){
      return getIPDInstancesInTree(null, iWithStartInstances, iWithChildren, iWithRelationObjects);
    }
    java.util.Enumeration aStartInstances = aInstancesForClassDef.elements();
    int i=0;
    IPDInstance[] aStartIpdInst = new IPDInstance[aInstancesForClassDef.size()];
    while (aStartInstances.hasMoreElements()){
      aStartIpdInst[i++] = (IPDInstance) aStartInstances.nextElement();
    }
    return getIPDInstancesInTree(aStartIpdInst, iWithStartInstances, iWithChildren, iWithRelationObjects);
  }


  //------------------------------------------------------------
  // getIPDInstancesInTree 
  //------------------------------------------------------------
  private IPDInstance[] getIPDInstancesInTree(IPDInstance[] iStartIPDInsts, bool iWithStartInstances, 
            bool iWithChildren, bool iWithRelationObjects)
  {
    // Instances are collected in a Hashtable keyed by ID, so one reached along several paths
    // appears once. If iWithChildren is false, the result is just the start instances, or nothing
    // when iWithStartInstances is also false.
    IPDInstance[] aReturn = new IPDInstance[0];
    if (iStartIPDInsts == null){
       return aReturn;
    }
    java.util.Hashtable aTree = new java.util.Hashtable();
    if (iWithStartInstances == true) {
      for (int i = 0; i < iStartIPDInsts.Length; i++) {
         aTree.put(getID(iStartIPDInsts[i]), iStartIPDInsts[i]);
      }
    }

    if (iWithChildren == true) {
      for (int i = 0; i < iStartIPDInsts.Length; i++) {
        // All starts are marked before any of them is expanded, so a start reached from a sibling
        // goes into the tree without being walked again.
        _treeVisited.put(getID(iStartIPDInsts[i]), iStartIPDInsts[i]);
      }
      for (int i = 0; i < iStartIPDInsts.Length; i++){
        AttributeDefList aAttList = iStartIPDInsts[i].getClassDef().getAttributes();
        if (aAttList != null){
          for (int j = 0; j < aAttList.getCount(); j++){
            AttributeDef aAttDef = aAttList.getItem(j);
            // indexOf returning 0 means the attribute name begins with "relation_".
            if (StringImpl.indexOf(aAttDef.getName(), "relation_") == 0 ){
              IPDInstance[] aChildren = null; 
              try{ 
                aChildren = (IPDInstance[])getValue(iStartIPDInsts[i], aAttDef.getName());
              }catch(PPRReplicaAttributeNotFoundException){
                // Ignore error
                continue;
              }                  
              // An empty relation, or a missing attribute caught above, skips only that attribute.
              if (aChildren == null) {
                continue;

              } else {
                java.util.Vector aChildrenVect = new java.util.Vector();
                for (int k = 0; k < aChildren.Length; k++){
                  // AddChildren object
                  if (iWithRelationObjects == true)
                    addTreeChild(aChildrenVect, aTree, aChildren[k]);

                  // If there is a target then add it
                  try{
                    // getAttribute throws rather than returning null when the child's class lacks
                    // "relationobjecttarget", and the catch below then skips the target for this
                    // child.
                    if (getAttribute(aChildren[k].getClassDef().getName(),"relationobjecttarget") != null) {
                      IPDInstance[] aRelationObjectChild = null;
                      aRelationObjectChild = (IPDInstance[]) getValue(aChildren[k], "relationobjecttarget");
                      // Only the first target is followed. For example, relation_x = [R] with R's
                      // relationobjecttarget = [T] gives children [T], or [R, T] when
                      // iWithRelationObjects is true.
                      if ((aRelationObjectChild != null) && (aRelationObjectChild.Length > 0))
                        addTreeChild(aChildrenVect, aTree, aRelationObjectChild[0]);
                    }
                  }catch(PPRReplicaAttributeNotFoundException){
                    // Ignore exception
                  }                  

                }

                // Transform the vector of children into an array
                aChildren = new IPDInstance[aChildrenVect.size()];
                // Children not yet visited become the start set of the next level. They are always
                // passed with start instances and children on, whatever the caller asked for at
                // the top level.
                java.util.Enumeration aEnum = aChildrenVect.elements();
                int l = 0;
                while (aEnum.hasMoreElements()) {
                  aChildren[l++] = (IPDInstance)aEnum.nextElement();
                }

                // Children are passed as start instances with children on, so each level adds
                // itself and walks its own relation_ attributes. Instances already walked are put
                // straight into the tree and not passed again, so cyclic relations end.
                IPDInstance[] aChildrenChilds = getIPDInstancesInTree(aChildren, true, true, iWithRelationObjects);
                // Results are merged by ID, so an instance found on several levels is kept once.
                for (int k =0; k < aChildrenChilds.Length; k++) {
                  aTree.put(getID(aChildrenChilds[k]), aChildrenChilds[k]);
                }
              }
            }
          }
        }
      }
    }
    // Convert to array
    aReturn = new IPDInstance[aTree.size()];
    // The array order follows Hashtable enumeration, not the order of the walk.
    java.util.Enumeration aTreeEnum = aTree.elements();
    int m = 0;
    while (aTreeEnum.hasMoreElements()) {
      aReturn[m++] = (IPDInstance)aTreeEnum.nextElement();
    }    
    return aReturn;
  }

  //------------------------------------------------------------
  // removeAttribute 
  //------------------------------------------------------------
  public virtual void removeAttribute(System.String iClassDefName, 
                                      System.String iAttributeName) {
    // Removes only the first attribute with that name and throws when there is none. Removing
    // "instanceid" makes getID return null for instances of that class afterwards.
    ClassDef aClassDef = (ClassDef) _allClassDefs.get(iClassDefName);
    for(int i=0; i < aClassDef.getAttributes().getCount(); i++){
      if (iAttributeName.Equals(aClassDef.getAttributes().getItem(i).getName()) == true) {
        aClassDef.getAttributes().remove(i);
        return;
      }
    }
    throw new PPRReplicaAttributeNotFoundException(iAttributeName);
  }


  //------------------------------------------------------------
  // addClassDefInternal 
  //------------------------------------------------------------
  private void addClassDefInternal(ClassDef iClassDef) {
    // A class already registered under this name has its instance table replaced, not merged.
    java.util.Hashtable aInstancesForClassDef = new java.util.Hashtable();
    // The class is put in _allClassDefs before the loop, because getID reaches getAttribute, which
    // looks the class up by name.
    _allClassDefs.put(iClassDef.getName(), iClassDef);
    InstanceSet aInst = iClassDef.getInstances();
    for(int i = 0; i < aInst.getCount(); i++){
      IPDInstance aIpdInst = new IPDInstance(this, aInst.getItem(i));
      // java.util.Hashtable rejects null keys, so an instance whose getID returns null makes this
      // put throw.
      aInstancesForClassDef.put(getID(aIpdInst), aIpdInst);
    }
    _allClassDefIPDInstances.put(iClassDef.getName(), aInstancesForClassDef);
  }
  //------------------------------------------------------------
  // ToString 
  //------------------------------------------------------------
  public override System.String ToString() {
      // Delegates to the wrapped replica.
      return _replica.ToString();
  }

  //------------------------------------------------------------
  // addTreeChild
  //------------------------------------------------------------
  private void addTreeChild(java.util.Vector iChildrenVect, java.util.Hashtable iTree, IPDInstance iChild) {
    // An instance already walked goes straight into the tree instead of being walked again.
    System.String aID = getID(iChild);
    // For example, with A relation_ to B and B relation_ to A, walking from A marks A. B is
    // unvisited, so it is added to the vector. The next level marks B, reads A, finds A already
    // visited, and puts A in the tree without walking it again.
    if (_treeVisited.containsKey(aID))
      iTree.put(aID, iChild);
    else
      iChildrenVect.addElement(iChild);
  }
}
}
