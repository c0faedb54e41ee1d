namespace com.quavanex.catjwsinfra
{
	public partial class GenericLocalProxy
	{
		/// <summary>
		/// Runs the call on the service implementation of the descriptor, created on the first call
		/// from its class; an exception thrown by the service reaches the caller as thrown.
		/// </summary>
		public virtual object invoke(object proxy, global::System.Reflection.MethodInfo method, object[] args)
		{
			if (_trace.isActivated())
				_trace.println("GenericLocalProxy.invoke(" + method.Name + ")");
			lock (this)
			{
				if (_impl == null)
					_impl = _descriptor.getJavaClass().newInstance();
			}
			try
			{
				return method.Invoke(_impl, args);
			}
			catch (global::System.Reflection.TargetInvocationException e)
			{
				global::System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw();
				throw;
			}
		}
	}
}
