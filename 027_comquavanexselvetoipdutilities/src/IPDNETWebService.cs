/*
 * Web service base class whose static setter copies jagged name/value rows into a two-dimensional
 * array, passes it to IPDBaseDataObject.setAttributes and wraps the result in an IPDArray.
 */
namespace com.quavanex.selveto.ipdutilities
{
	using System;

	using com.quavanex.catjsystem;
	using com.quavanex.selveto.ipdif;
	using com.ms.vjsharp.cor;
	using com.ms.vjsharp.lang;
	using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;

	public class IPDNETWebService : System.Web.Services.WebService
	{
		[JavaFlags(4)]
		public IPDNETWebService() : base()
		{
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public static IPDArray setAttributesObjectArray(IPDBaseDataObject ipdObject, System.Object[][] iProperties)
		{
			
			 System.Object[,] setVal = null ;
			try
			{
				for(var x=0;x<iProperties.Length;x++)
				{
					if(setVal==null)
					{
						// The width comes from the first row, but only columns 0 and 1 are filled,
						// so {{"a",1},{"b",2}} becomes a 2x2 array. A row shorter than two throws,
						// and that is rethrown as a JavaException. An empty outer array leaves
						// setVal null.
						setVal = new System.Object[iProperties.Length,iProperties[0].Length];
					}
					setVal[x,0] = iProperties[x][0];
					setVal[x,1] = iProperties[x][1];
				}
			}
			catch (System.Exception ex)
			{
				throw new JavaException(ex, 1);
			}
			return new IPDArray(ipdObject.setAttributes((System.Array) setVal));
		}

		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
