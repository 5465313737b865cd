/*
 * Wraps native memory in disposable marshal-context nodes, so that buffers and UTF-16 strings
 * handed to native code are freed when the node is disposed or finalized. Each class routes both
 * Dispose paths into a Release that frees its memory only when the pointer is set.
 */
using System;
using System.Runtime.InteropServices;

namespace msclr.interop
{
	internal class NativeBuffer : context_node_base, IDisposable
	{
		unsafe private sbyte* _ptr;

		~NativeBuffer()
		{
			this.Dispose(false);
		}

		private void DisposeManaged()
		{
			this.Release();
		}

		unsafe private void Release()
		{
			if (this._ptr != null)
			{
				NativeSupport.DeleteArray((void*)this._ptr);
			}
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				this.DisposeManaged();
			}
			else
			{
				this.Release();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}

	internal class NativeUnicodeString : context_node_base, IDisposable
	{
		private IntPtr _ip;

		/// <summary>
		/// Copies source into HGlobal memory and writes its address to *target; that pointer stays
		/// valid only until this node releases it. A null source yields IntPtr.Zero, which Release
		/// then skips.
		/// </summary>
		unsafe public NativeUnicodeString(char** target, string source)
		{
			this._ip = Marshal.StringToHGlobalUni(source);
			*target = (char*)this._ip.ToPointer();
		}

		~NativeUnicodeString()
		{
			this.Dispose(false);
		}

		private void DisposeManaged()
		{
			this.Release();
		}

		private void Release()
		{
			if (this._ip != IntPtr.Zero)
			{
				Marshal.FreeHGlobal(this._ip);
			}
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				this.DisposeManaged();
			}
			else
			{
				this.Release();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
