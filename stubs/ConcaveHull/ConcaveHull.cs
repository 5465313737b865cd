// Stand-in for the ConcaveHull library (Vertex, ConcaveHullFactory) used by
// MapDisplayControl.MakeConcaveHull: a k-nearest-neighbours concave hull (Moreira and Santos).
using System;
using System.Collections.Generic;
using System.Linq;

namespace ConcaveHull
{
    /// <summary>A point of the hull's input or output.</summary>
    public class Vertex
    {
        public double X { get; set; }
        public double Y { get; set; }

        public Vertex(double x, double y)
        {
            X = x;
            Y = y;
        }
    }

    /// <summary>
    /// Walks the outline from the lowest point, each step taking among the k nearest remaining points the one
    /// that turns furthest right without crossing the outline so far. When a step finds no such point or a
    /// point is left outside, k grows by one and the walk starts again. FinalK is the k that succeeded.
    /// </summary>
    public class ConcaveHullFactory
    {
        public static int FinalK { get; private set; }

        public static List<Vertex> CalculateConcaveHull(List<Vertex> points, int k)
        {
            var seen = new HashSet<Tuple<double, double>>();
            var data = new List<Vertex>();
            foreach (var p in points)
                if (seen.Add(Tuple.Create(p.X, p.Y))) data.Add(p);

            if (data.Count < 4)
            {
                FinalK = k;
                return new List<Vertex>(data);
            }
            k = Math.Max(k, 3);
            while (true)
            {
                if (k >= data.Count - 1) k = data.Count - 1;
                var hull = TryHull(data, k);
                if (hull != null || k >= data.Count - 1)
                {
                    FinalK = k;
                    return hull ?? ConvexHull(data);
                }
                k++;
            }
        }

        static List<Vertex> TryHull(List<Vertex> all, int k)
        {
            var dataset = new List<Vertex>(all);
            Vertex first = dataset.OrderBy(p => p.Y).ThenBy(p => p.X).First();
            var hull = new List<Vertex> { first };
            Vertex current = first;
            dataset.Remove(first);
            double back = Math.PI; // the walk starts as if coming from the west
            int step = 2;
            while ((current != first || step == 2) && dataset.Count > 0)
            {
                if (step == 5) dataset.Add(first);
                var cur = current;
                var candidates = dataset.OrderBy(p => Dist2(cur, p)).Take(k)
                    .OrderByDescending(p => ClockwiseFrom(back, Math.Atan2(p.Y - cur.Y, p.X - cur.X))).ToList();
                Vertex next = null;
                foreach (var c in candidates)
                {
                    int lastEdge = c == first ? 1 : 0;
                    bool crosses = false;
                    for (int i = lastEdge; i < hull.Count - 2 && !crosses; i++)
                        crosses = Intersects(cur, c, hull[i], hull[i + 1]);
                    if (!crosses) { next = c; break; }
                }
                if (next == null) return null;
                back = Math.Atan2(cur.Y - next.Y, cur.X - next.X);
                current = next;
                hull.Add(next);
                dataset.Remove(next);
                step++;
            }
            if (current != first) return null;
            foreach (var p in all)
                if (!InsideOrOn(p, hull)) return null;
            return hull;
        }

        static double Dist2(Vertex a, Vertex b) => (a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y);

        static double ClockwiseFrom(double back, double angle)
        {
            double d = back - angle;
            while (d <= 0) d += 2 * Math.PI;
            while (d > 2 * Math.PI) d -= 2 * Math.PI;
            return d;
        }

        static double Cross(Vertex o, Vertex a, Vertex b) => (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X);

        // Proper crossing of segments ab and cd; touching at a shared end point does not count.
        static bool Intersects(Vertex a, Vertex b, Vertex c, Vertex d)
        {
            if (a == c || a == d || b == c || b == d) return false;
            double d1 = Cross(c, d, a), d2 = Cross(c, d, b), d3 = Cross(a, b, c), d4 = Cross(a, b, d);
            return ((d1 > 0 && d2 < 0) || (d1 < 0 && d2 > 0)) && ((d3 > 0 && d4 < 0) || (d3 < 0 && d4 > 0));
        }

        static bool InsideOrOn(Vertex p, List<Vertex> ring)
        {
            bool inside = false;
            for (int i = 0, j = ring.Count - 1; i < ring.Count; j = i++)
            {
                Vertex a = ring[i], b = ring[j];
                if (Math.Abs(Cross(a, b, p)) < 1e-9 * (1 + Math.Abs(a.X) + Math.Abs(a.Y))
                    && p.X >= Math.Min(a.X, b.X) && p.X <= Math.Max(a.X, b.X)
                    && p.Y >= Math.Min(a.Y, b.Y) && p.Y <= Math.Max(a.Y, b.Y)) return true;
                if ((a.Y > p.Y) != (b.Y > p.Y) && p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X)
                    inside = !inside;
            }
            return inside;
        }

        // Monotone chain, closed like the walk's result.
        static List<Vertex> ConvexHull(List<Vertex> pts)
        {
            var s = pts.OrderBy(p => p.X).ThenBy(p => p.Y).ToList();
            var h = new List<Vertex>();
            foreach (var pass in new[] { s, Enumerable.Reverse(s).ToList() })
            {
                int start = h.Count;
                foreach (var p in pass)
                {
                    while (h.Count >= start + 2 && Cross(h[h.Count - 2], h[h.Count - 1], p) <= 0) h.RemoveAt(h.Count - 1);
                    h.Add(p);
                }
                h.RemoveAt(h.Count - 1);
            }
            h.Add(h[0]);
            return h;
        }
    }
}
