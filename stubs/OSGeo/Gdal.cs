// Stand-in for the GDAL C# binding (gdal_csharp, namespace OSGeo.GDAL): the classes and members GK_GDAL and RalbeFen
// call, each doing the work by P/Invoke into Debian's libgdal.so.32. As in the binding without UseExceptions, a failed
// open or create gives null and other failures give GDAL's error code; GDAL's last message is in Gdal.GetLastErrorMsg.
using System;
using System.Runtime.InteropServices;
using U8 = System.Runtime.InteropServices.UnmanagedType;

namespace OSGeo.GDAL
{
    public enum Access { GA_ReadOnly = 0, GA_Update = 1 }

    public enum DataType
    {
        GDT_Unknown = 0, GDT_Byte = 1, GDT_UInt16 = 2, GDT_Int16 = 3, GDT_UInt32 = 4, GDT_Int32 = 5,
        GDT_Float32 = 6, GDT_Float64 = 7, GDT_CInt16 = 8, GDT_CInt32 = 9, GDT_CFloat32 = 10, GDT_CFloat64 = 11
    }

    /// <summary>
    /// This enum stops at the blue band, unlike the binding's ColorInterp, which goes on with the
    /// alpha band and others. A band with such an interpretation comes back here as a value with no
    /// named member.
    /// </summary>
    public enum ColorInterp
    {
        GCI_Undefined = 0, GCI_GrayIndex = 1, GCI_PaletteIndex = 2, GCI_RedBand = 3, GCI_GreenBand = 4, GCI_BlueBand = 5
    }

    /// <summary>
    /// Only the first four methods are named here; the binding's ResampleAlg also has Lanczos,
    /// Average, Mode and more.
    /// </summary>
    public enum ResampleAlg { GRA_NearestNeighbour = 0, GRA_Bilinear = 1, GRA_Cubic = 2, GRA_CubicSpline = 3 }

    internal enum RWFlag { GF_Read = 0, GF_Write = 1 }

    public static class Gdal
    {
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int GDALProgressFuncDelegate(double Complete, IntPtr Message, IntPtr Data);

        [DllImport(Native.Lib)] static extern void GDALAllRegister();
        [DllImport(Native.Lib)] static extern IntPtr GDALOpen([MarshalAs(U8.LPUTF8Str)] string path, Access access);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetDriverByName([MarshalAs(U8.LPUTF8Str)] string name);
        [DllImport(Native.Lib)] static extern void CPLSetConfigOption([MarshalAs(U8.LPUTF8Str)] string key, [MarshalAs(U8.LPUTF8Str)] string value);
        [DllImport(Native.Lib)] static extern int GDALReprojectImage(IntPtr src, [MarshalAs(U8.LPUTF8Str)] string srcWkt, IntPtr dst,
            [MarshalAs(U8.LPUTF8Str)] string dstWkt, ResampleAlg alg, double memLimit, double maxError,
            GDALProgressFuncDelegate progress, [MarshalAs(U8.LPUTF8Str)] string progressArg, IntPtr options);
        [DllImport(Native.Lib)] static extern int GDALPolygonize(IntPtr srcBand, IntPtr maskBand, IntPtr outLayer, int pixValField,
            IntPtr options, GDALProgressFuncDelegate progress, [MarshalAs(U8.LPUTF8Str)] string progressArg);
        [DllImport(Native.Lib)] static extern int GDALContourGenerate(IntPtr srcBand, double interval, double contourBase, int fixedLevelCount,
            [In] double[] fixedLevels, int useNoData, double noDataValue, IntPtr outLayer, int idField, int elevField,
            GDALProgressFuncDelegate progress, [MarshalAs(U8.LPUTF8Str)] string progressArg);

        public static void AllRegister() { GDALAllRegister(); }

        public static Dataset Open(string utf8_path, Access eAccess)
        {
            IntPtr h = GDALOpen(Native.FilePath(utf8_path), eAccess);
            return h == IntPtr.Zero ? null : new Dataset(h);
        }

        public static Driver GetDriverByName(string name)
        {
            if (name == null) return null;
            IntPtr h = GDALGetDriverByName(name);
            return h == IntPtr.Zero ? null : new Driver(h);
        }

        public static void SetConfigOption(string pszKey, string pszValue) { CPLSetConfigOption(pszKey, pszValue); }

        public static string GetLastErrorMsg() { return Native.Str(Native.CPLGetLastErrorMsg()); }

        public static int ReprojectImage(Dataset src_ds, Dataset dst_ds, string src_wkt, string dst_wkt, ResampleAlg eResampleAlg,
            double WarpMemoryLimit, double maxerror, GDALProgressFuncDelegate callback, string callback_data)
        {
            int err = GDALReprojectImage(src_ds.Handle, src_wkt, dst_ds.Handle, dst_wkt, eResampleAlg, WarpMemoryLimit, maxerror,
                callback, callback_data, IntPtr.Zero);
            GC.KeepAlive(callback);
            return err;
        }

        public static int Polygonize(Band srcBand, Band maskBand, OSGeo.OGR.Layer outLayer, int iPixValField, string[] options,
            GDALProgressFuncDelegate callback, string callback_data)
        {
            using (var csl = new Native.Csl(options))
            {
                int err = GDALPolygonize(srcBand.Handle, maskBand == null ? IntPtr.Zero : maskBand.Handle, outLayer.Handle,
                    iPixValField, csl.Handle, callback, callback_data);
                GC.KeepAlive(callback);
                return err;
            }
        }

        public static int ContourGenerate(Band srcBand, double contourInterval, double contourBase, int fixedLevelCount, double[] fixedLevels,
            int useNoData, double noDataValue, OSGeo.OGR.Layer dstLayer, int idField, int elevField,
            GDALProgressFuncDelegate callback, string callback_data)
        {
            int err = GDALContourGenerate(srcBand.Handle, contourInterval, contourBase, fixedLevelCount, fixedLevels, useNoData, noDataValue,
                dstLayer.Handle, idField, elevField, callback, callback_data);
            GC.KeepAlive(callback);
            return err;
        }
    }

    public class Driver
    {
        [DllImport(Native.Lib)] static extern IntPtr GDALCreate(IntPtr drv, [MarshalAs(U8.LPUTF8Str)] string path, int x, int y, int bands,
            DataType type, IntPtr options);
        [DllImport(Native.Lib)] static extern IntPtr GDALCreateCopy(IntPtr drv, [MarshalAs(U8.LPUTF8Str)] string path, IntPtr src, int strict,
            IntPtr options, Gdal.GDALProgressFuncDelegate progress, [MarshalAs(U8.LPUTF8Str)] string progressArg);

        internal readonly IntPtr Handle;
        internal Driver(IntPtr h) { Handle = h; }

        public Dataset Create(string utf8_path, int xsize, int ysize, int bands, DataType eType, string[] options)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = GDALCreate(Handle, Native.FilePath(utf8_path), xsize, ysize, bands, eType, csl.Handle);
                return h == IntPtr.Zero ? null : new Dataset(h);
            }
        }

        public Dataset CreateCopy(string utf8_path, Dataset src, int strict, string[] options,
            Gdal.GDALProgressFuncDelegate callback, string callback_data)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = GDALCreateCopy(Handle, Native.FilePath(utf8_path), src.Handle, strict, csl.Handle, callback, callback_data);
                GC.KeepAlive(callback);
                return h == IntPtr.Zero ? null : new Dataset(h);
            }
        }
    }

    public class Dataset : IDisposable
    {
        [DllImport(Native.Lib)] static extern int GDALGetRasterXSize(IntPtr ds);
        [DllImport(Native.Lib)] static extern int GDALGetRasterYSize(IntPtr ds);
        [DllImport(Native.Lib)] static extern int GDALGetRasterCount(IntPtr ds);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetRasterBand(IntPtr ds, int n);
        [DllImport(Native.Lib)] static extern int GDALGetGeoTransform(IntPtr ds, [Out] double[] gt);
        [DllImport(Native.Lib)] static extern int GDALSetGeoTransform(IntPtr ds, [In] double[] gt);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetProjectionRef(IntPtr ds);
        [DllImport(Native.Lib)] static extern int GDALSetProjection(IntPtr ds, [MarshalAs(U8.LPUTF8Str)] string wkt);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetMetadata(IntPtr obj, [MarshalAs(U8.LPUTF8Str)] string domain);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetMetadataItem(IntPtr obj, [MarshalAs(U8.LPUTF8Str)] string name,
            [MarshalAs(U8.LPUTF8Str)] string domain);
        [DllImport(Native.Lib)] static extern int GDALDatasetRasterIO(IntPtr ds, RWFlag rw, int xOff, int yOff, int xSize, int ySize,
            IntPtr buf, int bufX, int bufY, DataType bufType, int bandCount, [In] int[] bandMap, int pixSp, int lineSp, int bandSp);
        [DllImport(Native.Lib)] static extern void GDALFlushCache(IntPtr ds);
        [DllImport(Native.Lib)] static extern void GDALClose(IntPtr ds);

        internal IntPtr Handle;
        internal Dataset(IntPtr h) { Handle = h; }

        public int RasterXSize { get { return GDALGetRasterXSize(Handle); } }
        public int RasterYSize { get { return GDALGetRasterYSize(Handle); } }
        public int RasterCount { get { return GDALGetRasterCount(Handle); } }

        public Band GetRasterBand(int nBand)
        {
            IntPtr h = GDALGetRasterBand(Handle, nBand);
            return h == IntPtr.Zero ? null : new Band(h, this);
        }

        public void GetGeoTransform(double[] argout) { GDALGetGeoTransform(Handle, argout); }
        public int SetGeoTransform(double[] argin) { return GDALSetGeoTransform(Handle, argin); }
        public string GetProjection() { return Native.Str(GDALGetProjectionRef(Handle)); }
        public string GetProjectionRef() { return Native.Str(GDALGetProjectionRef(Handle)); }
        public int SetProjection(string prj) { return GDALSetProjection(Handle, prj); }
        public string[] GetMetadata(string pszDomain) { return Native.StrList(GDALGetMetadata(Handle, pszDomain)); }
        public string GetMetadataItem(string pszName, string pszDomain) { return Native.Str(GDALGetMetadataItem(Handle, pszName, pszDomain)); }

        public int WriteRaster(int xOff, int yOff, int xSize, int ySize, float[] buffer, int buf_xSize, int buf_ySize,
            int bandCount, int[] bandMap, int pixelSpace, int lineSpace, int bandSpace)
        {
            GCHandle pin = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return GDALDatasetRasterIO(Handle, RWFlag.GF_Write, xOff, yOff, xSize, ySize, pin.AddrOfPinnedObject(), buf_xSize, buf_ySize,
                    DataType.GDT_Float32, bandCount, bandMap, pixelSpace, lineSpace, bandSpace);
            }
            finally { pin.Free(); }
        }

        public void FlushCache() { GDALFlushCache(Handle); }

        /// <summary>
        /// This class has no finalizer, so a Dataset that is never disposed is not closed here and
        /// its writes may not reach the file. The binding's Dataset closes the native dataset when
        /// the object is collected.
        /// </summary>
        public void Dispose()
        {
            if (Handle != IntPtr.Zero) GDALClose(Handle);
            Handle = IntPtr.Zero;
        }
    }

    public class Band : IDisposable
    {
        [DllImport(Native.Lib)] static extern int GDALGetRasterBandXSize(IntPtr b);
        [DllImport(Native.Lib)] static extern int GDALGetRasterBandYSize(IntPtr b);
        [DllImport(Native.Lib)] static extern DataType GDALGetRasterDataType(IntPtr b);
        [DllImport(Native.Lib)] static extern int GDALRasterIO(IntPtr b, RWFlag rw, int xOff, int yOff, int xSize, int ySize,
            IntPtr buf, int bufX, int bufY, DataType bufType, int pixSp, int lineSp);
        [DllImport(Native.Lib)] static extern double GDALGetRasterNoDataValue(IntPtr b, out int success);
        [DllImport(Native.Lib)] static extern int GDALSetRasterNoDataValue(IntPtr b, double value);
        [DllImport(Native.Lib)] static extern int GDALComputeRasterStatistics(IntPtr b, int approxOK, out double min, out double max,
            out double mean, out double stddev, Gdal.GDALProgressFuncDelegate progress, [MarshalAs(U8.LPUTF8Str)] string progressArg);
        [DllImport(Native.Lib)] static extern ColorInterp GDALGetRasterColorInterpretation(IntPtr b);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetRasterColorTable(IntPtr b);

        internal readonly IntPtr Handle;
        // The dataset owns the band; the reference keeps it reachable while the band is used.
        private readonly Dataset _owner;
        internal Band(IntPtr h, Dataset owner) { Handle = h; _owner = owner; }

        public int XSize { get { return GDALGetRasterBandXSize(Handle); } }
        public int YSize { get { return GDALGetRasterBandYSize(Handle); } }
        public DataType DataType { get { return GDALGetRasterDataType(Handle); } }

        public int ReadRaster(int xOff, int yOff, int xSize, int ySize, IntPtr buffer, int buf_xSize, int buf_ySize,
            DataType buf_type, int pixelSpace, int lineSpace)
        {
            return GDALRasterIO(Handle, RWFlag.GF_Read, xOff, yOff, xSize, ySize, buffer, buf_xSize, buf_ySize, buf_type, pixelSpace, lineSpace);
        }

        public int ReadRaster(int xOff, int yOff, int xSize, int ySize, float[] buffer, int buf_xSize, int buf_ySize, int pixelSpace, int lineSpace)
        {
            return Pinned(RWFlag.GF_Read, xOff, yOff, xSize, ySize, buffer, buf_xSize, buf_ySize, DataType.GDT_Float32, pixelSpace, lineSpace);
        }

        public int ReadRaster(int xOff, int yOff, int xSize, int ySize, short[] buffer, int buf_xSize, int buf_ySize, int pixelSpace, int lineSpace)
        {
            return Pinned(RWFlag.GF_Read, xOff, yOff, xSize, ySize, buffer, buf_xSize, buf_ySize, DataType.GDT_Int16, pixelSpace, lineSpace);
        }

        public int WriteRaster(int xOff, int yOff, int xSize, int ySize, float[] buffer, int buf_xSize, int buf_ySize, int pixelSpace, int lineSpace)
        {
            return Pinned(RWFlag.GF_Write, xOff, yOff, xSize, ySize, buffer, buf_xSize, buf_ySize, DataType.GDT_Float32, pixelSpace, lineSpace);
        }

        public int WriteRaster(int xOff, int yOff, int xSize, int ySize, IntPtr buffer, int buf_xSize, int buf_ySize,
            DataType buf_type, int pixelSpace, int lineSpace)
        {
            return GDALRasterIO(Handle, RWFlag.GF_Write, xOff, yOff, xSize, ySize, buffer, buf_xSize, buf_ySize, buf_type, pixelSpace, lineSpace);
        }

        private int Pinned(RWFlag rw, int xOff, int yOff, int xSize, int ySize, Array buffer, int buf_xSize, int buf_ySize,
            DataType type, int pixelSpace, int lineSpace)
        {
            GCHandle pin = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return GDALRasterIO(Handle, rw, xOff, yOff, xSize, ySize, pin.AddrOfPinnedObject(), buf_xSize, buf_ySize, type, pixelSpace, lineSpace);
            }
            finally { pin.Free(); }
        }

        public void GetNoDataValue(out double val, out int hasval) { val = GDALGetRasterNoDataValue(Handle, out hasval); }

        public int SetNoDataValue(double d) { return GDALSetRasterNoDataValue(Handle, d); }

        public int ComputeStatistics(bool approx_ok, out double min, out double max, out double mean, out double stddev,
            Gdal.GDALProgressFuncDelegate callback, string callback_data)
        {
            int err = GDALComputeRasterStatistics(Handle, approx_ok ? 1 : 0, out min, out max, out mean, out stddev, callback, callback_data);
            GC.KeepAlive(callback);
            return err;
        }

        public ColorInterp GetRasterColorInterpretation() { return GDALGetRasterColorInterpretation(Handle); }

        public ColorTable GetRasterColorTable()
        {
            IntPtr h = GDALGetRasterColorTable(Handle);
            return h == IntPtr.Zero ? null : new ColorTable(h, this);
        }

        public void Dispose() { }
    }

    public class ColorTable
    {
        [DllImport(Native.Lib)] static extern int GDALGetColorEntryCount(IntPtr t);
        [DllImport(Native.Lib)] static extern IntPtr GDALGetColorEntry(IntPtr t, int i);

        private readonly IntPtr _handle;
        private readonly Band _owner;
        internal ColorTable(IntPtr h, Band owner) { _handle = h; _owner = owner; }

        public int GetCount() { return GDALGetColorEntryCount(_handle); }

        public ColorEntry GetColorEntry(int entry)
        {
            IntPtr p = GDALGetColorEntry(_handle, entry);
            if (p == IntPtr.Zero) return null;
            return new ColorEntry
            {
                c1 = Marshal.ReadInt16(p, 0), c2 = Marshal.ReadInt16(p, 2), c3 = Marshal.ReadInt16(p, 4), c4 = Marshal.ReadInt16(p, 6)
            };
        }
    }

    public class ColorEntry
    {
        public short c1, c2, c3, c4;
    }
}
