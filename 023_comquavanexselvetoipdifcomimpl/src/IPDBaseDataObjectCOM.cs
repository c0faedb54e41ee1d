/*
 * Adapts a COM base data object to the IPD base data object interface, so callers handle IPD
 * wrappers instead of the COM object. Nearly every method follows one pattern: open a profiler
 * measurement named after the COM call, then forward the call. On a COMException it marks the
 * measurement failed and rethrows it as PPRIPDException, and it closes the measurement in finally.
 * Data objects that COM hands back are wrapped again with the same client ID. This covers single
 * results and the enumerations of children and usages. Wrappers passed in are unwrapped through
 * getBdo before they reach COM.
 */
using System;
using IEP_BaseDataObject = EPCONFIGFACTORYCACHELib.IEP_BaseDataObject;
using COMException = System.Runtime.InteropServices.COMException;
using IPDBaseDataObject = com.quavanex.selveto.ipdif.IPDBaseDataObject;
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
using java.util;
using Vector = java.util.Vector;
namespace com.quavanex.selveto.ipdifcomimpl {
	
	/// <summary>
	/// Each instance holds one COM object for its whole life. The client ID given to the base class
	/// tags every measurement and is copied into every wrapper this class creates.
	/// </summary>
	public class IPDBaseDataObjectCOM:IPDBasicImplCOM, IPDBaseDataObject {
		
		private IEP_BaseDataObject _bdo;
		/// <summary>
		/// Shared by all instances and initialised to false. In getId it selects whether the
		/// identifier is the COM object's own id or its objectuuid attribute.
		/// </summary>
		private static bool _usePoetID = false;
		
		public  IPDBaseDataObjectCOM(System.Int32 clientID, IEP_BaseDataObject bdo):base(clientID) 
		{
			_bdo = bdo;
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.String getId()
		{
			bool ok = true;
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetId");
			try {
				System.Object id = null;
				// When the flag is set, getInternalId opens its own measurement under the same
				// label, so one getId call is then recorded twice, nested.
				if (IPDBaseDataObjectCOM._usePoetID) {
					id = getInternalId();
				}
				else {
					// Example: if objectuuid holds a value, getId returns that value's ToString().
					// If the attribute is null, the COM id is returned instead.
					id = _bdo.GetAttribute("objectuuid");
				}
				
				// A null from either source falls back to GetId.
				if (id == null)
					return _bdo.GetId();
				else
					return id.ToString();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.String getInternalId()
		{
			bool ok = true;
			// Uses the same profiler label as getId, so the timings of the two methods are not
			// told apart by name.
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetId");
			try {
				return _bdo.GetId();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		[Obsolete]
		public virtual System.String getTableName()
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetTableName");
			bool ok = true;
			try {
				return _bdo.GetTableName();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.String getTypeName()
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetTypeName");
			bool ok = true;
			try {
				return _bdo.GetTypeName();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.Object getAttribute(System.String attrname)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetAttribute");
			bool ok = true;
			try {
				System.Object attr = _bdo.GetAttribute(attrname);
				// Only results that are COM data objects get wrapped. Strings, numbers, null and
				// other COM types are returned as given, so callers may receive either a wrapper
				// or a raw value.
				if (attr is IEP_BaseDataObject)
					return new IPDBaseDataObjectCOM(getClientID(), (IEP_BaseDataObject) attr);
				else
					return attr;
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual void  commitTransaction()
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.CommitTransaction");
			bool ok = true;
			try {
				// Commit and rollback act directly on the COM object; this wrapper keeps no
				// transaction state of its own.
				_bdo.CommitTransaction();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual void  rollbackTransaction()
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.RollbackTransaction");
			bool ok = true;
			try {
				_bdo.RollbackTransaction();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual void  delete(System.Int32 deleteOptions)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.Delete");
			bool ok = true;
			try {
				// The cast to the COM enum does no range check, so any int, including undefined
				// values or combined flags, reaches COM unchanged.
				_bdo.Delete((EPCONFIGFACTORYCACHELib.EPDeleteOptions) deleteOptions);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual java.util.Enumeration getChildren(System.String type)
		{
			IPDBdoEnumCOM children = new IPDBdoEnumCOM(getClientID());
			// Children are read eagerly. getChildrenInternal times only the GetChildren call.
			// toVector then fetches and wraps each element under its own measurement, and the
			// returned Enumeration walks that finished Vector. A failure part way through throws,
			// and no partial list is returned.
			return children.toVector(getChildrenInternal(type)).elements();
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual IPDBaseDataObject newChild(System.String childlistname, System.String type)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.NewChild");
			bool ok = true;
			try {
				return new IPDBaseDataObjectCOM(getClientID(), _bdo.NewChild(childlistname, type));
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual com.quavanex.selveto.ipdif.IPDBaseDataObject addChild(System.String type, com.quavanex.selveto.ipdif.IPDBaseDataObject child)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.AddChild");
			bool ok = true;
			try {
				// The child must be an IPDBaseDataObjectCOM. Another implementation fails this
				// cast with InvalidCastException, and a null child fails at getBdo with
				// NullReferenceException. Neither is caught here, so the measurement still ends
				// with ok true.
				IPDBaseDataObjectCOM childCOM = (IPDBaseDataObjectCOM) child;
				// The object COM returns is wrapped as a new instance; the wrapper passed in is
				// not reused.
				return new IPDBaseDataObjectCOM(getClientID(), _bdo.AddChild(type, childCOM.getBdo()));
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual java.util.Enumeration findUsage()
		{
			IPDBdoEnumCOM children = new IPDBdoEnumCOM(getClientID());
			// Same eager pattern as getChildren: every usage is fetched and wrapped before the
			// Enumeration is returned.
			return children.toVector(findUsageInternal()).elements();
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.Array getAttributes(System.Array attrnames)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetAttributes");
			bool ok = true;
			try {
				// The ref argument is the local parameter, so if COM replaces the array, the
				// caller's own reference is unchanged.
				return _bdo.GetAttributes(ref attrnames);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual void  setAttribute(System.String iName, System.Object iValue)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.SetAttribute");
			bool ok = true;
			try {
				// Unlike setAttributes, the value is passed through as is, so wrappers and
				// floating-point values are not converted here.
				_bdo.SetAttribute(iName, iValue);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.Array setAttributes(System.Array assocs)
		{
			// Expects a two-dimensional array whose column 1 holds values; wrapped objects and
			// floating-point values are rewritten in place before the COM call.
			//convert ipd args
			for (int i = 0; i < assocs.GetLength(0); i++) {
				// The array is read at (i, 1). An array that is not two-dimensional or has fewer
				// than two columns makes GetValue throw, and that is not turned into
				// PPRIPDException.
				System.Object val = assocs.GetValue(i, 1);
				// The caller's array is rewritten in place, so after the call it holds COM objects
				// where it held wrappers. Wrappers must be IPDBaseDataObjectCOM for this cast.
				if (val is com.quavanex.selveto.ipdif.IPDBaseDataObject)
					assocs.SetValue(((IPDBaseDataObjectCOM) val).getBdo(), i, 1);
				// This tests the value read before any rewrite, so a wrapper replaced above is
				// never also turned into a string. A java.lang.Double in column 1 is sent as the
				// string its ToString() gives.
				if ((val is java.lang.Float) || (val is java.lang.Double))
					assocs.SetValue(val.ToString(), i, 1);
			}
			// Only this step is timed; the conversion loop above runs outside any measurement.
			return setAttributesInternal(assocs);
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.Int32 isDerivedFromClass2(System.String xdotable)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.isDerivedFromClass2");
			bool ok = true;
			try {
				return _bdo.IsDerivedFromClass2(xdotable);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual com.quavanex.selveto.ipdif.IPDBaseDataObject Copy(System.Int32 iCopyOptions, IPDBaseDataObject iNewParent)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.Copy");
			bool ok = true;
			try {
				IPDBaseDataObjectCOM COMNewParent = (IPDBaseDataObjectCOM) iNewParent;
				// A null new parent reaches COM as null. A non-null one must be an
				// IPDBaseDataObjectCOM, or the cast throws InvalidCastException outside the
				// COMException handler. The copy is wrapped with this object's client ID.
				return new IPDBaseDataObjectCOM(getClientID(), _bdo.Copy(iCopyOptions, COMNewParent == null ? null : COMNewParent.getBdo()));
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		private EPCONFIGFACTORYCACHELib.IEnumBaseDataObject getChildrenInternal(System.String type)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.GetChildren");
			bool ok = true;
			try {
				// Returns the raw COM enumeration for getChildren to drain through toVector, so
				// this measurement covers only opening it, not reading its elements.
				return _bdo.GetChildren(type);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		private EPCONFIGFACTORYCACHELib.IEnumBaseDataObject findUsageInternal()
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.FindUsage");
			bool ok = true;
			try {
				return _bdo.FindUsage();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		private System.Array setAttributesInternal(System.Array associations)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_BaseDataObject.SetAttributes");
			bool ok = true;
			try {
				// The value returned is the COM result. Any array COM writes into the ref argument
				// stays in this local and is not passed back.
				return _bdo.SetAttributes(ref associations);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
		
		/// <summary>Permet d'acceder a l'objet IEP_BaseDataObject initial </summary>
		public virtual IEP_BaseDataObject getBdo()
		{
			// Used by addChild, Copy and setAttributes to unwrap wrappers passed in. It returns
			// the held COM reference itself.
			return _bdo;
		}
	}
}
