/*
 * Holds two settings, a maximum wait time and a maximum attempt count, given at construction and
 * changeable through setters; their ranges are never checked.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	public class HostMaxParameters
	{
		private int _maxTimeToWait;
		private int _maxAttempts;
		
		public HostMaxParameters(int maxTimeToWait, int maxAttempts)
		{
			_maxTimeToWait = maxTimeToWait;
			_maxAttempts = maxAttempts;
		}
		public virtual int getMaxTimeToWait()
		{
			return _maxTimeToWait;
		}
		public virtual int getMaxAttempts()
		{
			return _maxAttempts;
		}
		public virtual void  setMaxTimeToWait(int maxTimeToWait)
		{
			_maxTimeToWait = maxTimeToWait;
		}
		public virtual void  setMaxAttempts(int maxAttempts)
		{
			_maxAttempts = maxAttempts;
		}
	}
}
