using System;
using System.Runtime.InteropServices;
using ATL;

namespace XMLExportFileMngLib
{
	/// <summary>
	/// Wraps a native helper pointer. No finalizer is declared here, so the helper is released only
	/// when Dispose is called.
	/// </summary>
	public unsafe class XMLExportFileMngWrapper : IDisposable
	{
		private DLLDirectories.XMLExportFileUtilities* m_pUtilities;

		#region utilities

		private void free() 
		{
			if (m_pUtilities != null) 
			{
				Module1.doFree(m_pUtilities, 1u);
			}
			// Nulling the pointer makes a repeated free or Dispose a no-op and makes the query
			// methods return false afterwards.
			m_pUtilities = null;
		}
		#endregion;

		#region file infos

		/// <summary>
		/// Indicates if the export file is a version 5 file.
		/// </summary>
		/// <returns>true if the export file is a version 5 file</returns>
		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool isV5ExportFile()
		{
			// Returns false instead of calling native code once the helper has been freed or was
			// never set.
			return m_pUtilities != null ? Module1.doIsV5ExportFile(m_pUtilities) : false;
		}

		/// <summary>
		/// Indicates if the export file is protected with the TEA algorithm.
		/// </summary>
		/// <returns>true if the export file is protected with TEA</returns>
		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool isTEAEncrypted()
		{
			return m_pUtilities != null ? Module1.doIsTEAEncrypted(m_pUtilities) : false;
		}

		#endregion

		#region Interface IDisposable

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool bDisposing)
		{
			// Only explicit disposal frees the native helper; a call with false releases nothing.
			if (bDisposing) 
			{
				free();
			}
		}
		public void Dispose()
		{

		//  realized as virtual function, can be overridden
			Dispose(true);

		//  unregisters this object for finalization
			GC.SuppressFinalize(this);
		}

		#endregion
	}
}
