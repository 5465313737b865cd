// Stand-in for the OSR C# binding (osr_csharp, namespace OSGeo.OSR): SpatialReference and CoordinateTransformation,
// the members GK_GDAL and RalbeFen call, by P/Invoke into Debian's libgdal.so.32. Every SpatialReference keeps the
// traditional x/y (easting/longitude first) axis order the callers assume.
using System;
using System.Runtime.InteropServices;
using U8 = System.Runtime.InteropServices.UnmanagedType;

namespace OSGeo.OSR
{
    public class SpatialReference : IDisposable
    {
        [DllImport(Native.Lib)] static extern IntPtr OSRNewSpatialReference([MarshalAs(U8.LPUTF8Str)] string wkt);
        [DllImport(Native.Lib)] static extern void OSRRelease(IntPtr h);
        [DllImport(Native.Lib)] static extern void OSRSetAxisMappingStrategy(IntPtr h, int strategy);
        [DllImport(Native.Lib)] static extern int OSRImportFromEPSG(IntPtr h, int code);
        [DllImport(Native.Lib)] static extern int OSRImportFromWkt(IntPtr h, ref IntPtr wkt);
        [DllImport(Native.Lib)] static extern int OSRExportToProj4(IntPtr h, out IntPtr result);
        [DllImport(Native.Lib)] static extern int OSRExportToPrettyWkt(IntPtr h, out IntPtr result, int simplify);
        [DllImport(Native.Lib)] static extern int OSRIsGeographic(IntPtr h);
        [DllImport(Native.Lib)] static extern int OSRIsProjected(IntPtr h);
        [DllImport(Native.Lib)] static extern IntPtr OSRGetAuthorityName(IntPtr h, [MarshalAs(U8.LPUTF8Str)] string key);
        [DllImport(Native.Lib)] static extern IntPtr OSRGetAuthorityCode(IntPtr h, [MarshalAs(U8.LPUTF8Str)] string key);

        // OAMS_TRADITIONAL_GIS_ORDER
        private const int TraditionalGisOrder = 0;

        internal IntPtr Handle;

        /// <summary>
        /// Unlike the binding, which keeps GDAL's authority-compliant axis order, this stub sets
        /// traditional x/y order here and again after each import below.
        /// </summary>
        public SpatialReference(string wkt)
        {
            Handle = OSRNewSpatialReference(wkt);
            OSRSetAxisMappingStrategy(Handle, TraditionalGisOrder);
        }

        public int ImportFromEPSG(int arg)
        {
            int err = OSRImportFromEPSG(Handle, arg);
            OSRSetAxisMappingStrategy(Handle, TraditionalGisOrder);
            return err;
        }

        public int ImportFromWkt(ref string ppszInput)
        {
            IntPtr buf = Native.Utf8(ppszInput ?? "");
            try
            {
                IntPtr cursor = buf;
                int err = OSRImportFromWkt(Handle, ref cursor);
                OSRSetAxisMappingStrategy(Handle, TraditionalGisOrder);
                return err;
            }
            finally { Marshal.FreeHGlobal(buf); }
        }

        public int ExportToProj4(out string argout)
        {
            IntPtr p;
            int err = OSRExportToProj4(Handle, out p);
            argout = Native.TakeStr(p);
            return err;
        }

        public int ExportToPrettyWkt(out string argout, int simplify)
        {
            IntPtr p;
            int err = OSRExportToPrettyWkt(Handle, out p, simplify);
            argout = Native.TakeStr(p);
            return err;
        }

        public int IsGeographic() { return OSRIsGeographic(Handle); }
        public int IsProjected() { return OSRIsProjected(Handle); }
        public string GetAuthorityName(string target_key) { return Native.Str(OSRGetAuthorityName(Handle, target_key)); }
        public string GetAuthorityCode(string target_key) { return Native.Str(OSRGetAuthorityCode(Handle, target_key)); }

        public void Dispose()
        {
            if (Handle != IntPtr.Zero) OSRRelease(Handle);
            Handle = IntPtr.Zero;
        }
    }

    public class CoordinateTransformation : IDisposable
    {
        [DllImport(Native.Lib)] static extern IntPtr OCTNewCoordinateTransformation(IntPtr src, IntPtr dst);
        [DllImport(Native.Lib)] static extern void OCTDestroyCoordinateTransformation(IntPtr h);
        [DllImport(Native.Lib)] static extern int OCTTransform(IntPtr h, int count, ref double x, ref double y, ref double z);

        private IntPtr _handle;

        public CoordinateTransformation(SpatialReference src, SpatialReference dst)
        {
            _handle = OCTNewCoordinateTransformation(src.Handle, dst.Handle);
            if (_handle == IntPtr.Zero) throw new ApplicationException(OSGeo.GDAL.Gdal.GetLastErrorMsg());
        }

        /// <summary>Transforms {x, y} or {x, y, z} in place.</summary>
        public void TransformPoint(double[] inout)
        {
            double x = inout[0], y = inout[1], z = inout.Length > 2 ? inout[2] : 0;
            OCTTransform(_handle, 1, ref x, ref y, ref z);
            inout[0] = x;
            inout[1] = y;
            if (inout.Length > 2) inout[2] = z;
        }

        public void Dispose()
        {
            if (_handle != IntPtr.Zero) OCTDestroyCoordinateTransformation(_handle);
            _handle = IntPtr.Zero;
        }
    }
}
