/*
 * Acts as a Compensating Resource Manager compensator that only traces each phase callback to the
 * Java-style console and keeps no state. The CRM infrastructure drives it through the prepare
 * phase, then the commit or the abort phase, each as a begin call, one record call per log record
 * and an end call. No log record is read, every record callback returns false, and EndPrepare
 * returns true, so its only effect on the outcome is a successful prepare vote.
 */
using System;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	/// <summary>
	/// The fixed Guid gives the class a stable COM identity, which registration as a
	/// serviced-component compensator relies on.
	/// </summary>
	[Guid("C0E7647D-A98C-4231-AA0B-4F27981C8dE1")]
	public class CATTransactionCompensator: Compensator
	{

	public  CATTransactionCompensator() 
   {
      java.lang.System.@out.println("Compensator Constructor");
   }
	
   protected override void  Activate() 
   {
      java.lang.System.@out.println("Compensator Activated");
   }
	
	protected override void  Deactivate() 
   {
      java.lang.System.@out.println("Compensator Deactivated");
   }
	
	public override bool AbortRecord(LogRecord iRecord)
   {
      java.lang.System.@out.println("Compensator Abort Record");
      return false;
   }

	public override bool CommitRecord(LogRecord iRecord) 
   {
      java.lang.System.@out.println("Compensator Commit Record");
      return false;
   }

	public override bool PrepareRecord(LogRecord iRecord) 
   {
      java.lang.System.@out.println("Compensator Prepare Record");
      return false;
   }

	public override void BeginPrepare() 
   {
      java.lang.System.@out.println("Compensator Begin Prepare");
   }

	public override void BeginAbort(bool iRecovery) 
   {
      java.lang.System.@out.println("Compensator Begin Abort");
   }

	public override void BeginCommit(bool iRecovery) 
   {
      java.lang.System.@out.println("Compensator Begin Commit");
   }

	public override bool EndPrepare() 
   {
      java.lang.System.@out.println("Compensator End Prepare");
      return true;
   }

	public override void EndAbort() 
   {
      java.lang.System.@out.println("Compensator End Abort");
   }

	public override void EndCommit() 
   {
      java.lang.System.@out.println("Compensator End Commit");
   }
	}
}
