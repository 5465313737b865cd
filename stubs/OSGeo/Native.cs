// Stand-in for the GDAL/OGR/OSR C# bindings (gdal_csharp, ogr_csharp, osr_csharp): the helpers shared by the three
// namespaces. Every call goes by P/Invoke into Debian's libgdal.so.32 (package libgdal32).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace OSGeo
{
    internal static class Native
    {
        internal const string Lib = "libgdal.so.32";

        [DllImport(Lib)] internal static extern void VSIFree(IntPtr p);
        [DllImport(Lib)] internal static extern IntPtr CPLGetLastErrorMsg();

        /// <summary>A file name as GDAL reads it here: GDAL is native code that MONO_IOMAP doesn't reach, so the callers'
        /// Windows backslashes become slashes on Linux.</summary>
        internal static string FilePath(string path)
        {
            return path == null || System.IO.Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', '/');
        }

        /// <summary>A UTF-8 string GDAL owns (not freed here); null for a NULL pointer.</summary>
        internal static string Str(IntPtr p)
        {
            if (p == IntPtr.Zero) return null;
            int n = 0;
            while (Marshal.ReadByte(p, n) != 0) n++;
            byte[] b = new byte[n];
            Marshal.Copy(p, b, 0, n);
            return Encoding.UTF8.GetString(b);
        }

        /// <summary>A UTF-8 string GDAL allocated for the caller: read, then freed with VSIFree.</summary>
        internal static string TakeStr(IntPtr p)
        {
            string s = Str(p);
            if (p != IntPtr.Zero) VSIFree(p);
            return s;
        }

        /// <summary>A NULL-terminated char** (CSL) of UTF-8 strings, in unmanaged memory; empty strings are dropped.</summary>
        internal sealed class Csl : IDisposable
        {
            private readonly List<IntPtr> _items = new List<IntPtr>();
            public IntPtr Handle { get; private set; }

            public Csl(string[] list)
            {
                if (list == null) return;
                foreach (string s in list)
                    if (!string.IsNullOrEmpty(s)) _items.Add(Utf8(s));
                Handle = Marshal.AllocHGlobal(IntPtr.Size * (_items.Count + 1));
                for (int i = 0; i < _items.Count; i++) Marshal.WriteIntPtr(Handle, i * IntPtr.Size, _items[i]);
                Marshal.WriteIntPtr(Handle, _items.Count * IntPtr.Size, IntPtr.Zero);
            }

            public void Dispose()
            {
                foreach (IntPtr p in _items) Marshal.FreeHGlobal(p);
                _items.Clear();
                if (Handle != IntPtr.Zero) Marshal.FreeHGlobal(Handle);
                Handle = IntPtr.Zero;
            }
        }

        /// <summary>A NUL-terminated UTF-8 copy in unmanaged memory (free with Marshal.FreeHGlobal).</summary>
        internal static IntPtr Utf8(string s)
        {
            if (s == null) return IntPtr.Zero;
            byte[] b = Encoding.UTF8.GetBytes(s);
            IntPtr p = Marshal.AllocHGlobal(b.Length + 1);
            Marshal.Copy(b, 0, p, b.Length);
            Marshal.WriteByte(p, b.Length, 0);
            return p;
        }

        /// <summary>A NULL-terminated char** read into a string array (GDAL keeps ownership).</summary>
        internal static string[] StrList(IntPtr list)
        {
            var result = new List<string>();
            if (list == IntPtr.Zero) return result.ToArray();
            for (int i = 0; ; i++)
            {
                IntPtr p = Marshal.ReadIntPtr(list, i * IntPtr.Size);
                if (p == IntPtr.Zero) break;
                result.Add(Str(p));
            }
            return result.ToArray();
        }
    }
}
