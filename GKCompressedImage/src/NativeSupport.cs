using System;
using System.Runtime.InteropServices;

// The module's own functions, shared by the Extractor and the msclr.interop marshalling nodes.
internal static class NativeSupport
{
	// Readies the decoder and its status (error) messages; the Extractor calls it on creation.
	internal static void initializeStatusStrings()
	{
		LizardTech.LTIImageFilter.Initialize();
	}

	// The decoder's drivers and messages stay registered for the rest of the process (GK_GDAL uses them too).
	internal static void terminateStatusStrings()
	{
	}

	// Frees an array allocated on the native heap (Marshal.AllocHGlobal).
	unsafe internal static void DeleteArray(void* array)
	{
		Marshal.FreeHGlobal((IntPtr)array);
	}
}
