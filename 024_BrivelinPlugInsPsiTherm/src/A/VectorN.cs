/*
 * Holds a point or vector of any dimension in a double array and provides vector arithmetic,
 * distance measures and tolerance-based equality tests, with the 2D helpers reading only the first
 * two components. Components can be reached through a 1-based indexer or through the zero-based
 * array directly, so this[1] and X refer to the same value. Each instance can also carry two
 * untyped tags, an index, a mark flag and a lazily created list of MeshEdge items. The array
 * exists only after a sized constructor or Allocate has run, so with the parameterless constructor
 * every coordinate access fails until Allocate is called.
 */
using Brivelin;
using Brivelin.CyMath;
using System;
using System.Collections.Generic;

namespace A
{
    class VectorN
    {
        /// <summary>
        /// Coordinate storage; its length sets the dimension that the per-component loops walk.
        /// </summary>
        double[] values;

        public Object TagA;

        public Object TagB;

        /// <summary>
        /// Starts at -1 and every constructor leaves it there.
        /// </summary>
        public int Index = -1;
        public bool IsMarked = false;

        List<MeshEdge> items;
        public VectorN() { }


        public VectorN(int dimension)
        {
            Index = -1;
            this.Allocate(dimension);
        }

        public VectorN(double x, double y)
        {
            Index = -1;
            this.Allocate(2);
            values[0] = x;
            values[1] = y;
        }
        public VectorN(double x, double y, double z)
        {
            Index = -1;
            this.Allocate(3);
            values[0] = x;
            values[1] = y;
            values[2] = z;
        }
        ~VectorN()
        {
            values = null;
        }
        public List<MeshEdge> Items
        {
            get
            {
                return items;
            }
        }
        /// <summary>
        /// Creates the list on the first call, so Items returns null until AddItem has been called
        /// once.
        /// </summary>
        public void AddItem(MeshEdge item)
        {
            if (items == null)
            {
                items = new List<MeshEdge>();
            }
            items.Add(item);
        }

        /// <summary>
        /// Uses the 1-based indexer, so positions 1 to 3 are x, y and z, and both inputs need at
        /// least three components; (1,0,0) cross (0,1,0) gives (0,0,1).
        /// </summary>
        public static VectorN Cross(VectorN first, VectorN second)
        {
            // Circular y component times z component - Circular z component times y component
            // Circular z component times x component - Circular x component times z component
            // Circular x component times y component - Circular y component times x component 

            VectorN bV = new VectorN(3);
            bV[1] = first[2] * second[3] - first[3] * second[2];
            bV[2] = first[3] * second[1] - first[1] * second[3];
            bV[3] = first[1] * second[2] - first[2] * second[1];

            return bV;
        }

        public override string ToString()
        {
            string text = "";
            // Each component is followed by TF.L(1), so the separator also follows the last value.
            for (int i = 0; i < this.values.Length; i++)
            {
                text += this.values[i].ToString();
                text += TF.L(1);
            }
            return text;
        }

        /// <summary>
        /// Halbiert den Abstand der zwei Punkte
        /// </summary>
        public VectorN Midpoint(VectorN other)
        {
            // Averages component by component, so (0,0) and (2,4) give (1,2); the loop runs over
            // this instance's length and the result takes its size from other, so both need the
            // same dimension.
            VectorN bV = new VectorN(other.values.Length);
            for (int i = 0; i < this.values.Length; i++)
            {
                bV.values[i] = (this.values[i] + other.values[i]) * 0.5;
            }
            return bV;
        }

        /// <summary>
        /// Euclidean distance over every component of this instance, so other needs at least as
        /// many; (0,0) to (3,4) gives 5.
        /// </summary>
        public double DistanceTo(VectorN other)
        {
            double num = 0.0;
            for (int i = 0; i < this.values.Length; i++)
            {
                double num2 = other.values[i] - this.values[i];
                num += num2 * num2;
            }
            return Math.Sqrt(num);
        }

        public double DistanceTo(Brivelin.CyMath.Vector2 point)
        {
            // Reads only the first two components, so any z value has no effect.
            double num = this[1] - point.x;
            double num2 = this[2] - point.y;
            return Math.Sqrt(num * num + num2 * num2);
        }

        public bool IsSameXY(Brivelin.CyMath.Vector2 point)
        {
            // Tests each axis separately against a fixed 1E-08, which checks a square box rather
            // than a circle.
            if (Math.Abs(this[1] - point.x) > 1E-08)
            {
                return false;
            }
            if (Math.Abs(this[2] - point.y) > 1E-08)
            {
                return false;
            }
            return true;
        }

        public bool IsSameXY(Brivelin.CyMath.Vector2 point, double tolerance)
        {
            if (Math.Abs(this[1] - point.x) > tolerance)
            {
                return false;
            }
            if (Math.Abs(this[2] - point.y) > tolerance)
            {
                return false;
            }
            return true;
        }

        public bool IsSameXY(double x, double y, double tolerance)
        {
            if (Math.Abs(this[1] - x) > tolerance)
            {
                return false;
            }
            if (Math.Abs(this[2] - y) > tolerance)
            {
                return false;
            }
            return true;
        }

        public bool IsSamePoint(VectorN other)
        {
            // Checks x and y first so that clearly different points return early, then checks the
            // full distance, so a point that differs only in z also fails.
            if (Math.Abs(this[1] - other[1]) > 1E-08)
            {
                return false;
            }
            if (Math.Abs(this[2] - other[2]) > 1E-08)
            {
                return false;
            }
            if (this.DistanceTo(other) > 1E-08)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Prüft auf Punktgleichheit, Toleranz wird angegeben
        /// </summary>
        public bool IsSamePoint(VectorN other, double tolerance)
        {
            if (Math.Abs(this[1] - other[1]) > tolerance)
            {
                return false;
            }
            if (Math.Abs(this[2] - other[2]) > tolerance)
            {
                return false;
            }
            // The distance test can fail after both axis tests pass: with tolerance 0.1, (0,0) and
            // (0.08,0.08) are within 0.1 on each axis but about 0.113 apart.
            if (this.DistanceTo(other) > tolerance)
            {
                return false;
            }
            return true;
        }

        public Brivelin.CyMath.Vector2 ToVector2()
        {
            return new Brivelin.CyMath.Vector2(this[1], this[2]);
        }

        public void Transform(Brivelin.CyMath.Matrix4 matrix)
        {
            // x and y go through Vector3.Transform with a fixed third component of 1.0, only the
            // new x and y are written back, and any further components keep their values.
            Brivelin.CyMath.Vector3 vector = new Brivelin.CyMath.Vector3(this[1], this[2], 1.0);
            vector.Transform(matrix);
            this[1] = vector.x;
            this[2] = vector.y;
        }

        public static VectorN Subtract(VectorN first, VectorN second)
        {
            // Subtracts component by component, first minus second; the result has first's size,
            // so second needs at least as many components.
            VectorN bV = new VectorN(first.values.Length);
            for (int i = 0; i < first.values.Length; i++)
            {
                bV.values[i] = first.values[i] - second.values[i];
            }
            return bV;
        }

        
        public static  Brivelin.CyMath.Vector2 Difference2D(VectorN from, VectorN to)
        {
            // Reads the zero-based array directly and returns to minus from in the plane, so (1,1)
            // to (4,5) gives (3,4).
            return new Brivelin.CyMath.Vector2(to.values[0] - from.values[0], to.values[1] - from.values[1]);
        }

        public double Length()
        {
            double num = 0.0;
            for (int i = 0; i < this.values.Length; i++)
            {
                num += this.values[i] * this.values[i];
            }
            // A sum of squares at or below 1E-12 returns exactly 0; components (1E-7, 1E-7) give a
            // sum of 2E-14 and therefore a length of 0.
            if (Math.Abs(num) > 1E-12)
            {
                return Math.Sqrt(num);
            }
            return 0.0;
        }

        /// <summary>
        /// Copies only the coordinates into a new instance; tags, mark and items are not carried
        /// over, and Index is -1 again.
        /// </summary>
        public VectorN Clone()
        {
            VectorN bV = new VectorN(this.values.Length);
            for (int i = 0; i < this.values.Length; i++)
            {
                bV.values[i] = this.values[i];
            }
            return bV;
        }
        public void CopyTo(Brivelin.CyMath.Vector2 target)
        {
            target.x = this.values[0];
            target.y = this.values[1];
        }
        public void CopyFrom(Brivelin.CyMath.Vector2 source)
        {
            this.values[0] = source.x;
            this.values[1] = source.y;
        }
        public void CopyFrom(VectorN source)
        {
            // Loops over this instance's length, so source needs at least as many components and
            // any extra ones are ignored.
            for (int i = 0; i < this.values.Length; i++)
            {
                this.values[i] = source.values[i];
            }
        }
        public void CopyTo(VectorN target)
        {
            for (int i = 0; i < this.values.Length; i++)
            {
                target.values[i] = this.values[i];
            }
        }
        /// <summary>
        /// Replaces the array with a new, zero-filled one, so any earlier coordinates are lost.
        /// </summary>
        public void Allocate(int dimension)
        {
            this.values = new double[dimension];
        }

        public void Clear()
        {
            for (int i = 0; i < this.values.Length; i++)
            {
                this.values[i] = 0.0;
            }
        }

        /// <summary>
        /// 1-based: position 1 maps to values[0], so this[1] is X and this[2] is Y, and position 0
        /// is out of range.
        /// </summary>
        public double this[int position]
        {
            get
            {
                return this.values[position - 1];
            }
            set
            {
                this.values[position - 1] = value;
            }
        }

        /// <summary>
        /// Zero-based direct access to the first component, the same slot as this[1].
        /// </summary>
        public double X
        {
            get
            {
                return this.values[0];
            }
            set
            {
                this.values[0] = value;
            }
        }

        public double Y
        {
            get
            {
                return this.values[1];
            }
            set
            {
                this.values[1] = value;
            }
        }
    }
}
