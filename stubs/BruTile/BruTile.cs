// Stand-in for BruTile (tile schema arithmetic, tile fetching over HTTP, a tile cache, and the WMS bounding box
// and layer types), which RalbeFen's BrutileServiceProvider and WebMap code call. Only the members those callers
// use are here. Tiles are fetched with HttpWebRequest from the URL the service provider is given (settings or the
// caller); nothing here names a server.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace BruTile
{
    /// <summary>A rectangle in the schema's units, given as minX, minY, maxX, maxY.</summary>
    public class Extent
    {
        public Extent(double minX, double minY, double maxX, double maxY)
        {
            MinX = minX; MinY = minY; MaxX = maxX; MaxY = maxY;
        }
        public double MinX { get; private set; }
        public double MinY { get; private set; }
        public double MaxX { get; private set; }
        public double MaxY { get; private set; }
    }

    /// <summary>Column, row and level of a tile; equal indexes are one cache key.</summary>
    public class TileIndex
    {
        public TileIndex(int col, int row, string level)
        {
            Col = col; Row = row; Level = level;
        }
        public int Col { get; private set; }
        public int Row { get; private set; }
        public string Level { get; private set; }

        public override bool Equals(object obj)
        {
            var o = obj as TileIndex;
            return o != null && o.Col == Col && o.Row == Row && o.Level == Level;
        }
        public override int GetHashCode()
        {
            return Col ^ (Row << 16) ^ (Level == null ? 0 : Level.GetHashCode());
        }
    }

    public class TileInfo
    {
        public TileIndex Index { get; set; }
        public Extent Extent { get; set; }
    }

    public interface ITileSchema
    {
        IEnumerable<TileInfo> GetTilesInView(Extent extent, string level);
        int GetTileWidth(string level);
        int GetTileHeight(string level);
    }

    public interface ITileProvider
    {
        byte[] GetTile(TileInfo tileInfo);
    }

    public interface ITileSource
    {
        ITileProvider Provider { get; }
        ITileSchema Schema { get; }
    }

    public class TileSource : ITileSource
    {
        public TileSource(ITileProvider provider, ITileSchema schema)
        {
            Provider = provider; Schema = schema;
        }
        public ITileProvider Provider { get; private set; }
        public ITileSchema Schema { get; private set; }
    }

    /// <summary>
    /// A tile grid: an origin at the top left, one resolution (units per pixel) per level, square tiles, rows
    /// counted downward. GetTilesInView lists the tiles of a level that cover an extent, clipped to the schema's
    /// extent.
    /// </summary>
    public class TileSchema : ITileSchema
    {
        public TileSchema(Extent extent, double originX, double originY, IDictionary<string, double> resolutions, int tileSize)
        {
            Extent = extent; OriginX = originX; OriginY = originY; Resolutions = resolutions; TileSize = tileSize;
        }
        public Extent Extent { get; private set; }
        public double OriginX { get; private set; }
        public double OriginY { get; private set; }
        public IDictionary<string, double> Resolutions { get; private set; }
        public int TileSize { get; private set; }

        public IEnumerable<TileInfo> GetTilesInView(Extent extent, string level)
        {
            double res = Resolutions[level];
            double span = TileSize * res;
            double minX = Math.Max(extent.MinX, Extent.MinX), maxX = Math.Min(extent.MaxX, Extent.MaxX);
            double minY = Math.Max(extent.MinY, Extent.MinY), maxY = Math.Min(extent.MaxY, Extent.MaxY);
            if (minX >= maxX || minY >= maxY) yield break;
            int firstCol = (int)Math.Floor((minX - OriginX) / span);
            int lastCol = (int)Math.Ceiling((maxX - OriginX) / span) - 1;
            int firstRow = (int)Math.Floor((OriginY - maxY) / span);
            int lastRow = (int)Math.Ceiling((OriginY - minY) / span) - 1;
            for (int row = firstRow; row <= lastRow; row++)
                for (int col = firstCol; col <= lastCol; col++)
                    yield return new TileInfo
                    {
                        Index = new TileIndex(col, row, level),
                        Extent = new Extent(OriginX + col * span, OriginY - (row + 1) * span,
                                            OriginX + (col + 1) * span, OriginY - row * span)
                    };
        }

        public int GetTileWidth(string level) { return TileSize; }
        public int GetTileHeight(string level) { return TileSize; }
    }
}

namespace BruTile.Predefined
{
    /// <summary>The web mercator grid (EPSG:3857) of 256-pixel tiles, levels 0 to 19, as XYZ tile services use.</summary>
    public class GlobalSphericalMercator : TileSchema
    {
        private const double HalfWorld = 20037508.342789244;

        public GlobalSphericalMercator()
            : base(new Extent(-HalfWorld, -HalfWorld, HalfWorld, HalfWorld), -HalfWorld, HalfWorld, Levels(), 256)
        {
        }

        private static IDictionary<string, double> Levels()
        {
            var d = new Dictionary<string, double>();
            for (int z = 0; z <= 19; z++)
                d[z.ToString(System.Globalization.CultureInfo.InvariantCulture)] = 2 * HalfWorld / 256 / Math.Pow(2, z);
            return d;
        }
    }
}

namespace BruTile.Web
{
    /// <summary>
    /// Fetches a tile over HTTP from a URL pattern holding {x}, {y} and {z} (column, row, level).
    /// A failed request throws WebException.
    /// </summary>
    public class WebTileProvider : ITileProvider
    {
        private readonly string _urlFormatter;

        public WebTileProvider(string urlFormatter)
        {
            _urlFormatter = urlFormatter;
        }

        public byte[] GetTile(TileInfo tileInfo)
        {
            string url = _urlFormatter
                .Replace("{x}", tileInfo.Index.Col.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .Replace("{y}", tileInfo.Index.Row.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .Replace("{z}", tileInfo.Index.Level);
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.Timeout = 30000;
            using (var response = request.GetResponse())
            using (var stream = response.GetResponseStream())
            using (var ms = new MemoryStream())
            {
                stream.CopyTo(ms);
                return ms.ToArray();
            }
        }
    }
}

namespace BruTile.Web.Wms
{
    /// <summary>A layer's bounding box in one CRS, as a WMS capabilities document lists it.</summary>
    public class BoundingBox
    {
        public string CRS { get; set; }
        public double MinX { get; set; }
        public double MinY { get; set; }
        public double MaxX { get; set; }
        public double MaxY { get; set; }
    }

    /// <summary>A layer of a WMS capabilities document: its name, title and bounding boxes.</summary>
    public class Layer
    {
        public Layer() { BoundingBox = new List<BoundingBox>(); }
        public string Name { get; set; }
        public string Title { get; set; }
        public List<BoundingBox> BoundingBox { get; set; }
    }
}

namespace BruTile.Cache
{
    public interface ITileCache<T>
    {
        void Add(TileIndex index, T tile);
        T Find(TileIndex index);
    }

    /// <summary>Keeps tiles in memory; safe for the parallel fetches of a tile manager.</summary>
    public class MemoryCache<T> : ITileCache<T>
    {
        private readonly ConcurrentDictionary<TileIndex, T> _tiles = new ConcurrentDictionary<TileIndex, T>();

        public void Add(TileIndex index, T tile) { _tiles[index] = tile; }
        public T Find(TileIndex index) { T t; _tiles.TryGetValue(index, out t); return t; }
    }
}
