// Stand-in for LizardTech's MrSID/JPEG 2000 decoder (LizardTech.LTIImageFilter), which GKCompressedImage's
// Extractor holds as a native reader. It hands on to GDAL (Debian's libgdal.so.32): JPEG 2000 is read by its
// JP2OpenJPEG driver; MrSID only where a GDAL with a MrSID driver is installed (Debian's has none).
using System;
using System.Runtime.InteropServices;

namespace LizardTech
{
	/// <summary>An open image: a GDAL dataset, kept in native memory so the Extractor can hold it by pointer.</summary>
	public unsafe struct LTIImageFilter
	{
		private const string GdalLib = "libgdal.so.32";

		[DllImport(GdalLib)] private static extern void GDALAllRegister();
		[DllImport(GdalLib)] private static extern IntPtr GDALGetDriverByName(string name);
		[DllImport(GdalLib)] private static extern IntPtr GDALOpen(string path, int access);
		[DllImport(GdalLib)] private static extern void GDALClose(IntPtr dataset);
		[DllImport(GdalLib)] private static extern int GDALGetRasterXSize(IntPtr dataset);
		[DllImport(GdalLib)] private static extern int GDALGetRasterYSize(IntPtr dataset);
		[DllImport(GdalLib)] private static extern int GDALGetRasterCount(IntPtr dataset);
		[DllImport(GdalLib)] private static extern int GDALGetGeoTransform(IntPtr dataset, double[] transform);
		[DllImport(GdalLib)] private static extern IntPtr GDALGetRasterBand(IntPtr dataset, int band);
		[DllImport(GdalLib)] private static extern int GDALGetOverviewCount(IntPtr band);
		[DllImport(GdalLib)] private static extern int GDALRasterIO(IntPtr band, int rwFlag, int xOff, int yOff, int xSize, int ySize,
			void* buffer, int bufXSize, int bufYSize, int bufType, int pixelSpace, int lineSpace);
		[DllImport(GdalLib)] private static extern void CPLErrorReset();
		[DllImport(GdalLib)] private static extern IntPtr CPLGetLastErrorMsg();

		private const int GA_ReadOnly = 0;
		private const int GF_Read = 0;
		private const int GDT_Byte = 1;
		private const int CE_None = 0;

		private static bool _Registered;

		private IntPtr _Dataset;

		/// <summary>Registers the decoders (GDAL's drivers) once per process.</summary>
		public static void Initialize()
		{
			if (!_Registered)
			{
				GDALAllRegister();
				_Registered = true;
			}
		}

		/// <summary>True when a decoder of that name (a GDAL driver, e.g. "JP2OpenJPEG", "MrSID") is at hand.</summary>
		public static bool HasDecoder(string name)
		{
			Initialize();
			return GDALGetDriverByName(name) != IntPtr.Zero;
		}

		/// <summary>Opens an image; null when it can't be read (LastError tells why). GDAL is native code that MONO_IOMAP
		/// doesn't reach, so the callers' Windows backslashes become slashes on Linux.</summary>
		public static LTIImageFilter* Open(string path)
		{
			Initialize();
			CPLErrorReset();
			if (path != null && System.IO.Path.DirectorySeparatorChar != '\\')
				path = path.Replace('\\', '/');
			IntPtr dataset = GDALOpen(path, GA_ReadOnly);
			if (dataset == IntPtr.Zero)
				return null;
			LTIImageFilter* reader = (LTIImageFilter*)Marshal.AllocHGlobal(sizeof(LTIImageFilter));
			reader->_Dataset = dataset;
			return reader;
		}

		/// <summary>Closes the image and frees the reader.</summary>
		public static void Delete(LTIImageFilter* reader)
		{
			if (reader == null)
				return;
			GDALClose(reader->_Dataset);
			Marshal.FreeHGlobal((IntPtr)reader);
		}

		/// <summary>The message of the last decoder error.</summary>
		public static string LastError { get { return Marshal.PtrToStringAnsi(CPLGetLastErrorMsg()); } }

		public int Width { get { return GDALGetRasterXSize(_Dataset); } }
		public int Height { get { return GDALGetRasterYSize(_Dataset); } }
		public int NumBands { get { return GDALGetRasterCount(_Dataset); } }

		/// <summary>Upper left corner and pixel size in world units (GDAL's geotransform: 0, 3 and 1, 5).</summary>
		public void GetGeoCoord(out double xUL, out double yUL, out double xRes, out double yRes)
		{
			double[] transform = new double[6];
			GDALGetGeoTransform(_Dataset, transform);
			xUL = transform[0];
			yUL = transform[3];
			xRes = transform[1];
			yRes = transform[5];
		}

		/// <summary>Number of reduced resolution levels (each half the last) the image holds.</summary>
		public int ResolutionLevels { get { return GDALGetOverviewCount(GDALGetRasterBand(_Dataset, 1)); } }

		/// <summary>
		/// Reads a window of one band (1-based) as bytes into buffer, scaled to bufWidth x bufHeight pixels.
		/// False on failure (LastError tells why).
		/// </summary>
		public bool Read(int band, int x, int y, int width, int height, byte* buffer, int bufWidth, int bufHeight)
		{
			CPLErrorReset();
			IntPtr hBand = GDALGetRasterBand(_Dataset, band);
			if (hBand == IntPtr.Zero)
				return false;
			return GDALRasterIO(hBand, GF_Read, x, y, width, height, buffer, bufWidth, bufHeight, GDT_Byte, 0, 0) == CE_None;
		}
	}
}
