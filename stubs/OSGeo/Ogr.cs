// Stand-in for the OGR C# binding (ogr_csharp, namespace OSGeo.OGR): the members GK_GDAL calls (shapefile to KML, and
// the shapefile layer a polygonized grid is written into), by P/Invoke into Debian's libgdal.so.32. A failed open or
// create gives null, as in the binding without UseExceptions.
using System;
using System.Runtime.InteropServices;
using U8 = System.Runtime.InteropServices.UnmanagedType;

namespace OSGeo.OGR
{
    /// <summary>
    /// Only three of the binding's field types are declared here; their values are OGR's own codes
    /// for integer, real and string fields.
    /// </summary>
    public enum FieldType { OFTInteger = 0, OFTReal = 2, OFTString = 4 }

    /// <summary>
    /// Only four of the binding's geometry types are declared here, with OGR's own values for them.
    /// </summary>
    public enum wkbGeometryType { wkbUnknown = 0, wkbPoint = 1, wkbLineString = 2, wkbPolygon = 3 }

    public static class Ogr
    {
        [DllImport(Native.Lib)] static extern void OGRRegisterAll();
        [DllImport(Native.Lib)] static extern IntPtr OGRGetDriverByName([MarshalAs(U8.LPUTF8Str)] string name);
        [DllImport(Native.Lib)] static extern IntPtr OGROpen([MarshalAs(U8.LPUTF8Str)] string path, int update, IntPtr driverOut);

        public static void RegisterAll() { OGRRegisterAll(); }

        public static Driver GetDriverByName(string name)
        {
            IntPtr h = OGRGetDriverByName(name);
            return h == IntPtr.Zero ? null : new Driver(h);
        }

        public static DataSource Open(string utf8_path, int update)
        {
            // Backslashes in the path become slashes on Linux, while the binding hands the path to
            // GDAL unchanged.
            IntPtr h = OGROpen(Native.FilePath(utf8_path), update, IntPtr.Zero);
            return h == IntPtr.Zero ? null : new DataSource(h);
        }
    }

    public class Driver
    {
        [DllImport(Native.Lib)] static extern IntPtr OGR_Dr_CreateDataSource(IntPtr drv, [MarshalAs(U8.LPUTF8Str)] string name, IntPtr options);
        [DllImport(Native.Lib)] static extern IntPtr OGR_Dr_CopyDataSource(IntPtr drv, IntPtr src, [MarshalAs(U8.LPUTF8Str)] string name,
            IntPtr options);

        private readonly IntPtr _handle;
        internal Driver(IntPtr h) { _handle = h; }

        /// <summary>
        /// The same backslash-to-slash rewrite applies to the new file's name here and in
        /// CopyDataSource.
        /// </summary>
        public DataSource CreateDataSource(string utf8_path, string[] options)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = OGR_Dr_CreateDataSource(_handle, Native.FilePath(utf8_path), csl.Handle);
                return h == IntPtr.Zero ? null : new DataSource(h);
            }
        }

        public DataSource CopyDataSource(DataSource copy_ds, string utf8_path, string[] options)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = OGR_Dr_CopyDataSource(_handle, copy_ds.Handle, Native.FilePath(utf8_path), csl.Handle);
                return h == IntPtr.Zero ? null : new DataSource(h);
            }
        }
    }

    /// <summary>
    /// Unlike the binding's DataSource, which a finalizer also closes, this one is closed only by
    /// Dispose.
    /// </summary>
    public class DataSource : IDisposable
    {
        [DllImport(Native.Lib)] static extern int OGR_DS_GetLayerCount(IntPtr ds);
        [DllImport(Native.Lib)] static extern IntPtr OGR_DS_GetLayer(IntPtr ds, int i);
        [DllImport(Native.Lib)] static extern IntPtr OGR_DS_CopyLayer(IntPtr ds, IntPtr srcLayer, [MarshalAs(U8.LPUTF8Str)] string name,
            IntPtr options);
        [DllImport(Native.Lib)] static extern IntPtr OGR_DS_CreateLayer(IntPtr ds, [MarshalAs(U8.LPUTF8Str)] string name, IntPtr srs,
            wkbGeometryType type, IntPtr options);
        [DllImport(Native.Lib)] static extern void OGR_DS_Destroy(IntPtr ds);

        internal IntPtr Handle;
        internal DataSource(IntPtr h) { Handle = h; }

        public int GetLayerCount() { return OGR_DS_GetLayerCount(Handle); }

        public Layer GetLayerByIndex(int index)
        {
            IntPtr h = OGR_DS_GetLayer(Handle, index);
            return h == IntPtr.Zero ? null : new Layer(h, this);
        }

        public Layer CopyLayer(Layer src_layer, string new_name, string[] options)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = OGR_DS_CopyLayer(Handle, src_layer.Handle, new_name, csl.Handle);
                return h == IntPtr.Zero ? null : new Layer(h, this);
            }
        }

        public Layer CreateLayer(string name, OSGeo.OSR.SpatialReference srs, wkbGeometryType geom_type, string[] options)
        {
            using (var csl = new Native.Csl(options))
            {
                IntPtr h = OGR_DS_CreateLayer(Handle, name, srs == null ? IntPtr.Zero : srs.Handle, geom_type, csl.Handle);
                return h == IntPtr.Zero ? null : new Layer(h, this);
            }
        }

        public void Dispose()
        {
            if (Handle != IntPtr.Zero) OGR_DS_Destroy(Handle);
            Handle = IntPtr.Zero;
        }
    }

    public class Layer
    {
        [DllImport(Native.Lib)] static extern IntPtr OGR_L_GetName(IntPtr l);
        [DllImport(Native.Lib)] static extern int OGR_L_CreateField(IntPtr l, IntPtr field, int approxOK);

        internal readonly IntPtr Handle;
        // The data source owns the layer; the reference keeps it reachable while the layer is used.
        private readonly DataSource _owner;
        internal Layer(IntPtr h, DataSource owner) { Handle = h; _owner = owner; }

        public string GetName() { return Native.Str(OGR_L_GetName(Handle)); }

        public int CreateField(FieldDefn field_def, int approx_ok) { return OGR_L_CreateField(Handle, field_def.Handle, approx_ok); }
    }

    public class FieldDefn : IDisposable
    {
        [DllImport(Native.Lib)] static extern IntPtr OGR_Fld_Create([MarshalAs(U8.LPUTF8Str)] string name, FieldType type);
        [DllImport(Native.Lib)] static extern void OGR_Fld_Destroy(IntPtr f);

        internal IntPtr Handle;

        public FieldDefn(string name, FieldType field_type) { Handle = OGR_Fld_Create(name, field_type); }

        public void Dispose()
        {
            if (Handle != IntPtr.Zero) OGR_Fld_Destroy(Handle);
            Handle = IntPtr.Zero;
        }
    }
}
