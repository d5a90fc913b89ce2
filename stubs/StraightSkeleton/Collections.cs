// Stand-in for the straight-skeleton library's Java-style collections and vector types
// (java.util, javax.vecmath, utils as the converted assembly names them): only what Roof.cs calls.
using System.Collections;
using System.Collections.Generic;

namespace java.util
{
    public interface Iterator
    {
        bool hasNext();
        object next();
    }

    public interface Collection
    {
        Iterator iterator();
    }

    public interface Map
    {
        Collection values();
    }

    internal class ListIterator : Iterator, Collection
    {
        private readonly IList _items;
        private int _next;

        internal ListIterator(IList items)
        {
            _items = items;
        }

        public bool hasNext()
        {
            return _next < _items.Count;
        }

        /// <summary>
        /// Past the end, this throws ArgumentOutOfRangeException from the list, where Java's
        /// Iterator.next throws NoSuchElementException.
        /// </summary>
        public object next()
        {
            return _items[_next++];
        }

        public Iterator iterator()
        {
            return new ListIterator(_items);
        }
    }

    /// <summary>Map keeping its entries in insertion order</summary>
    internal class LinkedHashMap : Map
    {
        private readonly List<object> _keys = new List<object>();
        private readonly List<object> _values = new List<object>();

        /// <summary>
        /// Returns nothing, where Java's LinkedHashMap.put returns the previous value for the key,
        /// or null.
        /// </summary>
        internal void put(object key, object value)
        {
            int i = _keys.IndexOf(key);
            if (i >= 0)
                _values[i] = value;
            else
            {
                _keys.Add(key);
                _values.Add(value);
            }
        }

        public Collection values()
        {
            return new ListIterator(_values);
        }
    }
}

namespace javax.vecmath
{
    public class Point3d
    {
        public double x, y, z;

        public Point3d(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }
    }

    public class Vector3d
    {
        public double x, y, z;

        public Vector3d(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }
    }
}

namespace utils
{
    using java.util;
    using javax.vecmath;

    /// <summary>Ordered cyclic list (of edges or points)</summary>
    public class Loop : IEnumerable
    {
        internal readonly List<object> items = new List<object>();

        public void append(object item)
        {
            items.Add(item);
        }

        public Iterator iterator()
        {
            return new ListIterator(items);
        }

        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    /// <summary>List of loops, the first one the outer</summary>
    public class LoopL
    {
        internal readonly List<Loop> loops = new List<Loop>();

        public void add(Loop loop)
        {
            loops.Add(loop);
        }

        public Iterator iterator()
        {
            return new ListIterator(loops);
        }
    }

    /// <summary>Plane a·x + b·y + c·z + d = 0</summary>
    public class LinearForm3D
    {
        internal readonly double a, b, c, d;

        internal LinearForm3D(double a, double b, double c, double d)
        {
            this.a = a;
            this.b = b;
            this.c = c;
            this.d = d;
        }

        /// <summary>Unit normal (a, b, c) of the plane</summary>
        public Vector3d createNormalVector()
        {
            double len = System.Math.Sqrt(a * a + b * b + c * c);
            return new Vector3d(a / len, b / len, c / len);
        }
    }
}
