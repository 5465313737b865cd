// Stand-in for EXIFTagReader (ExifTagCollection, ExifTag), an outside library that is not served: the EXIF tags of an
// image read from System.Drawing's Image.PropertyItems (libgdiplus reads them through libexif). Value is the tag's
// text: ASCII as written, a GPS latitude/longitude (three rationals: degrees, minutes, seconds) as decimal degrees,
// other rationals as their quotient, integers as numbers (several values separated by spaces).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Text;

namespace EXIFTagReader
{
    public class ExifTag
    {
        public ExifTag(int id, string value) { Id = id; Value = value; }

        /// <summary>The EXIF tag number (GPS tags 1 to 4: latitude ref, latitude, longitude ref, longitude).</summary>
        public int Id { get; private set; }

        public string Value { get; private set; }

        public override string ToString() { return Id + ": " + Value; }
    }

    public class ExifTagCollection : IEnumerable<ExifTag>
    {
        private readonly List<ExifTag> _tags = new List<ExifTag>();

        public ExifTagCollection(Image image)
        {
            foreach (PropertyItem item in image.PropertyItems)
                _tags.Add(new ExifTag(item.Id, FormatValue(item)));
        }

        private static string FormatValue(PropertyItem item)
        {
            byte[] v = item.Value ?? new byte[0];
            var parts = new List<string>();
            switch (item.Type)
            {
                case 2: // ASCII
                    return Encoding.ASCII.GetString(v).TrimEnd('\0');
                case 3: // SHORT
                    for (int i = 0; i + 1 < v.Length; i += 2) parts.Add(BitConverter.ToUInt16(v, i).ToString(CultureInfo.CurrentCulture));
                    break;
                case 4: // LONG
                    for (int i = 0; i + 3 < v.Length; i += 4) parts.Add(BitConverter.ToUInt32(v, i).ToString(CultureInfo.CurrentCulture));
                    break;
                case 9: // SLONG
                    for (int i = 0; i + 3 < v.Length; i += 4) parts.Add(BitConverter.ToInt32(v, i).ToString(CultureInfo.CurrentCulture));
                    break;
                case 5: // RATIONAL
                case 10: // SRATIONAL
                    var q = new List<double>();
                    for (int i = 0; i + 7 < v.Length; i += 8)
                    {
                        double num = item.Type == 5 ? (double)BitConverter.ToUInt32(v, i) : BitConverter.ToInt32(v, i);
                        double den = item.Type == 5 ? (double)BitConverter.ToUInt32(v, i + 4) : BitConverter.ToInt32(v, i + 4);
                        q.Add(den == 0 ? 0 : num / den);
                    }
                    // GPS latitude (2) and longitude (4) are degrees, minutes and seconds.
                    if ((item.Id == 2 || item.Id == 4) && q.Count == 3)
                        return (q[0] + q[1] / 60.0 + q[2] / 3600.0).ToString(CultureInfo.CurrentCulture);
                    foreach (double d in q) parts.Add(d.ToString(CultureInfo.CurrentCulture));
                    break;
                default: // BYTE, UNDEFINED and the rest
                    foreach (byte b in v) parts.Add(b.ToString(CultureInfo.CurrentCulture));
                    break;
            }
            return string.Join(" ", parts);
        }

        public int Count { get { return _tags.Count; } }

        public IEnumerator<ExifTag> GetEnumerator() { return _tags.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
