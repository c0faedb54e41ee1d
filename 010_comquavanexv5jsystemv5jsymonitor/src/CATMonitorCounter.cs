/*
 * Accumulates samples of one integer value, keeping the last, minimum, maximum, running sum and
 * count, from which an average is read.
 */
using System;

namespace com.quavanex.catjsystem.catjsymonitor {
	
	public class CATMonitorCounter {
		
		private int currentValue; // value of last sample
		private int minimumValue; // minimum of samples
		private int maximumValue; // maximum of samples
		private long cumulValue;  // cumulative value of samples
		private int nbSamples;    // nmber of samples

		public CATMonitorCounter()
		{
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]		
		public virtual void  setValue(int value)
		{
			{
				// An empty counter, whether new or reset, takes the first sample as all of its
				// statistics; e.g. samples 3, 7, 5 give min 3, max 7, sum 15 and average 5.
				if (nbSamples == 0)
				{
					currentValue = value;
					minimumValue = value;
					maximumValue = value;
					cumulValue = value;
					nbSamples = 1;
				}
				else
				{
					currentValue = value;
					minimumValue = System.Math.Min(minimumValue, currentValue);
					maximumValue = System.Math.Max(maximumValue, currentValue);
					cumulValue = cumulValue + currentValue;
					nbSamples++;
				}
			}
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public virtual void  reset()
		{
			{
				// Zeroing the count is enough, because the next setValue overwrites the other
				// fields.
				nbSamples = 0;
			}
		}
		
		public virtual int getCurrentValue()
		{
			return currentValue;
		}
		
		public virtual int getMaximumValue()
		{
			return maximumValue;
		}
		
		public virtual int getMinimumValue()
		{
			return minimumValue;
		}
		
		public virtual int getAverageValue()
		{
			return (int) (cumulValue / nbSamples);
		}
	}
}
