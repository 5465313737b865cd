// Stand-in for Golden Software Surfer's automation server (Surfer.Application), which SurferLib drives
// to grid a point file. It is no host program: GridData itself grids the x, y, z columns of the data
// file by inverse distance squared and writes a Surfer 6 binary grid ("DSBB"), which SurferLib reads.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace Surfer
{
    public enum SrfDocTypes { srfDocPlot = 1, srfDocWks = 2 }
    public enum SrfSaveTypes { srfSaveChangesNo = 0, srfSaveChangesYes = 1 }
    public enum SrfGridFormat { srfGridFmtBinary = 1, srfGridFmtAscii = 2 }
    public enum SrfGridAlgorithm { srfInverseDistance = 1 }

    public interface IPlotDocument { }

    public interface IDocuments
    {
        object Add(SrfDocTypes docType);
        void CloseAll(SrfSaveTypes saveChanges);
    }

    public interface IApplication
    {
        IDocuments Documents { get; }
        bool Visible { get; set; }
        bool GridData(
            object DataFile = null,
            object xCol = null,
            object yCol = null,
            object zCol = null,
            object arg4 = null,
            object arg5 = null,
            object arg6 = null,
            object arg7 = null,
            object NumCols = null,
            object NumRows = null,
            object xMin = null,
            object xMax = null,
            object yMin = null,
            object yMax = null,
            object Algorithm = null,
            object arg15 = null,
            object arg16 = null,
            object arg17 = null,
            object arg18 = null,
            object arg19 = null,
            object arg20 = null,
            object arg21 = null,
            object arg22 = null,
            object arg23 = null,
            object arg24 = null,
            object arg25 = null,
            object arg26 = null,
            object arg27 = null,
            object arg28 = null,
            object arg29 = null,
            object arg30 = null,
            object arg31 = null,
            object arg32 = null,
            object arg33 = null,
            object arg34 = null,
            object arg35 = null,
            object arg36 = null,
            object arg37 = null,
            object arg38 = null,
            object arg39 = null,
            object arg40 = null,
            object arg41 = null,
            object arg42 = null,
            object arg43 = null,
            object arg44 = null,
            object arg45 = null,
            object arg46 = null,
            object arg47 = null,
            object arg48 = null,
            object OutGrid = null,
            object OutFmt = null,
            object arg51 = null,
            object arg52 = null,
            object arg53 = null,
            object arg54 = null,
            object arg55 = null,
            object arg56 = null);
        void Quit();
    }

    class PlotDocument : IPlotDocument { }

    class Documents : IDocuments
    {
        readonly List<object> open = new List<object>();
        public object Add(SrfDocTypes docType)
        {
            // Add only records an empty plot document in a list and opens no plot window, unlike
            // Surfer, where a new plot document has its own window.
            var d = new PlotDocument();
            open.Add(d);
            return d;
        }
        public void CloseAll(SrfSaveTypes saveChanges) { open.Clear(); }
    }

    [ProgId("Surfer.Application")]
    public class Application : IApplication
    {
        readonly Documents documents = new Documents();
        public IDocuments Documents => documents;
        public bool Visible { get; set; }
        public void Quit() { documents.CloseAll(SrfSaveTypes.srfSaveChangesNo); }

        /// <summary>
        /// Grids the data file (comma, tab or space separated; lines that do not start with numbers are
        /// skipped; a column of 0 or none means columns 1, 2 and 3) onto NumCols x NumRows nodes from
        /// xMin..xMax and yMin..yMax. The rows are written from yMin upwards.
        /// </summary>
        public bool GridData(
            object DataFile = null,
            object xCol = null,
            object yCol = null,
            object zCol = null,
            object arg4 = null,
            object arg5 = null,
            object arg6 = null,
            object arg7 = null,
            object NumCols = null,
            object NumRows = null,
            object xMin = null,
            object xMax = null,
            object yMin = null,
            object yMax = null,
            object Algorithm = null,
            object arg15 = null,
            object arg16 = null,
            object arg17 = null,
            object arg18 = null,
            object arg19 = null,
            object arg20 = null,
            object arg21 = null,
            object arg22 = null,
            object arg23 = null,
            object arg24 = null,
            object arg25 = null,
            object arg26 = null,
            object arg27 = null,
            object arg28 = null,
            object arg29 = null,
            object arg30 = null,
            object arg31 = null,
            object arg32 = null,
            object arg33 = null,
            object arg34 = null,
            object arg35 = null,
            object arg36 = null,
            object arg37 = null,
            object arg38 = null,
            object arg39 = null,
            object arg40 = null,
            object arg41 = null,
            object arg42 = null,
            object arg43 = null,
            object arg44 = null,
            object arg45 = null,
            object arg46 = null,
            object arg47 = null,
            object arg48 = null,
            object OutGrid = null,
            object OutFmt = null,
            object arg51 = null,
            object arg52 = null,
            object arg53 = null,
            object arg54 = null,
            object arg55 = null,
            object arg56 = null)
        {
            // Algorithm, the search and smoothing settings and every other argument besides the
            // data file, the three columns, the node counts, the limits and OutGrid are ignored:
            // the grid is always made by inverse distance squared over all points, unlike Surfer,
            // which grids by the algorithm and options it is given.
            int cx = Col(xCol, 1), cy = Col(yCol, 2), cz = Col(zCol, 3);
            var xs = new List<double>(); var ys = new List<double>(); var zs = new List<double>();
            foreach (var line in File.ReadAllLines(Convert.ToString(DataFile)))
            {
                var f = line.Split(new[] { ',', '\t', ' ', ';' }, StringSplitOptions.RemoveEmptyEntries);
                if (f.Length < Math.Max(cx, Math.Max(cy, cz))) continue;
                double x, y, z;
                if (double.TryParse(f[cx - 1], NumberStyles.Float, CultureInfo.InvariantCulture, out x)
                    && double.TryParse(f[cy - 1], NumberStyles.Float, CultureInfo.InvariantCulture, out y)
                    && double.TryParse(f[cz - 1], NumberStyles.Float, CultureInfo.InvariantCulture, out z))
                { xs.Add(x); ys.Add(y); zs.Add(z); }
            }
            if (xs.Count == 0) throw new InvalidDataException("No data in " + DataFile);
            int nx = Convert.ToInt32(NumCols), ny = Convert.ToInt32(NumRows);
            double x0 = Convert.ToDouble(xMin), x1 = Convert.ToDouble(xMax), y0 = Convert.ToDouble(yMin), y1 = Convert.ToDouble(yMax);
            double dx = nx > 1 ? (x1 - x0) / (nx - 1) : 0, dy = ny > 1 ? (y1 - y0) / (ny - 1) : 0;
            var grid = new float[ny, nx];
            double zlo = double.MaxValue, zhi = double.MinValue;
            for (int r = 0; r < ny; r++)
                for (int c = 0; c < nx; c++)
                {
                    double gx = x0 + c * dx, gy = y0 + r * dy, sw = 0, swz = 0, v = double.NaN;
                    for (int i = 0; i < xs.Count; i++)
                    {
                        double d2 = (xs[i] - gx) * (xs[i] - gx) + (ys[i] - gy) * (ys[i] - gy);
                        if (d2 == 0) { v = zs[i]; break; }
                        sw += 1 / d2; swz += zs[i] / d2;
                    }
                    if (double.IsNaN(v)) v = swz / sw;
                    grid[r, c] = (float)v;
                    zlo = Math.Min(zlo, v); zhi = Math.Max(zhi, v);
                }
            // OutFmt is ignored and a Surfer 6 binary grid is always written, unlike Surfer, which
            // writes an ASCII grid when srfGridFmtAscii is passed.
            using (var bw = new BinaryWriter(File.Create(Convert.ToString(OutGrid))))
            {
                bw.Write("DSBB".ToCharArray());
                bw.Write((short)nx); bw.Write((short)ny);
                bw.Write(x0); bw.Write(x1); bw.Write(y0); bw.Write(y1); bw.Write(zlo); bw.Write(zhi);
                for (int r = 0; r < ny; r++)
                    for (int c = 0; c < nx; c++) bw.Write(grid[r, c]);
            }
            return true;
        }

        static int Col(object col, int dflt)
        {
            int c = col == null ? 0 : Convert.ToInt32(col);
            return c <= 0 ? dflt : c;
        }
    }
}
