/*
 * Wraps a transaction identifier string with value equality, so instances with matching id text
 * compare equal. The default constructor starts at "0"; the manager fills the id from the COM+
 * transaction Guid's text.
 */
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	public class CATTransactionId
	{
	private string _id;

	public  CATTransactionId() 
   {
      _id = "0";
   }
	
	public  CATTransactionId(string iId) 
   {
      _id = iId;
   }

	public virtual  string  getId() 
   {
      return _id;
   }
	
	public virtual  void  setId(string iId) 
   {
      _id = iId;
   }

	/// <summary>
	/// The hash is the Java string hash of the id, so equal strings give equal hashes as Equals
	/// requires.
	/// </summary>
	public override  int  GetHashCode()
   {
      return com.ms.vjsharp.lang.StringImpl.hashCode(_id);
   }
	
	public override  bool  Equals(object iObj)
   {
      if (iObj is CATTransactionId)
      {
         string otherId=((CATTransactionId) iObj).getId();
         // When this id is null, only another null id counts as equal.
         if (otherId == null && _id == null)
            return true;
         else if (_id != null && com.ms.vjsharp.lang.StringImpl.equals(_id,otherId))
            return true;
      }
      return false;
   }}
	}
