/*
 * Declares the COM transaction outcome-events interface so a managed class can be advised as its
 * sink. The Guid and the IUnknown-based layout must match the native interface, and the method
 * order sets the vtable slots.
 */
using System;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	/// <java-interface/>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown),Guid("3A6AD9E2-23B9-11cf-AD60-00AA00A74CCD")]
	public interface ITransactionOutcomeEvents
	{
		void Committed(int fRetaining,IntPtr pNewUOW,int hr);
		void Aborted(IntPtr pboidReason,int fRetaining,IntPtr pNewUOW,int hr);
		void HeuristicDecision(uint dwDecision,IntPtr pboidReason,int hr);
		void Indoubt();
		}
	}
