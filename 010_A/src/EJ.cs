/*
 * Mutable integer point whose A and B are x and y, with N and O as aliases for them. It converts
 * implicitly to and from Point and Size, compares by value with EJ, Point and Size, and supports
 * adding and subtracting offsets. L and M change the point in place, while K changes it and also
 * returns the changed value.
 */
using System;
using System.Drawing;

namespace A {
    internal struct EJ {
        internal int A;
        internal int B;

        public EJ(int x, int y) {
            this.A = x;
            this.B = y;
        }

        public EJ(EJ point) {
            this.A = point.A;
            this.B = point.B;
        }

        public EJ(Point point) {
            this.A = point.X;
            this.B = point.Y;
        }

        /// <summary>
        /// A size becomes a point with x equal to its width and y equal to its height.
        /// </summary>
        public EJ(Size size) {
            this.A = size.Width;
            this.B = size.Height;
        }

        /// <summary>
        /// Shared zero point returned by J and Empty.
        /// </summary>
        private static EJ empty = new EJ(0, 0);

        public static implicit operator Size(EJ point) {
            return new Size(point.A, point.B);
        }

        public static implicit operator EJ(Size size) {
            return new EJ(size.Width, size.Height);
        }

        public static implicit operator Point(EJ point) {
            return new Point(point.A, point.B);
        }

        public static implicit operator EJ(Point point) {
            return new EJ(point.X, point.Y);
        }

        public override bool Equals(object obj) {
            if (obj is EJ) {
                EJ other = (EJ)obj;
                return ((this.A == other.A) && (this.B == other.B));
            } else {
                return false;
            }
        }

        public override int GetHashCode() {
            // XOR of the two coordinates, so equal points hash equally.
            return (this.A ^ this.B);
        }

        public static bool operator ==(EJ left, EJ right) {
            return ((left.A == right.A) && (left.B == right.B));
        }

        /// <summary>
        /// Comparisons with Point and Size match x and y to X and Y, or to Width and Height.
        /// </summary>
        public static bool operator ==(EJ left, Point right) {
            return ((left.A == right.X) && (left.B == right.Y));
        }

        public static bool operator ==(EJ left, Size right) {
            return ((left.A == right.Width) && (left.B == right.Height));
        }

        public static bool operator !=(EJ left, EJ right) {
            return ((left.A != right.A) || (left.B != right.B));
        }

        public static bool operator !=(EJ left, Point right) {
            return ((left.A != right.X) || (left.B != right.Y));
        }

        public static bool operator !=(EJ left, Size right) {
            return ((left.A != right.Width) || (left.B != right.Height));
        }

        public static EJ operator +(EJ left, EJ right) {
            return new EJ(left.A + right.A, left.B + right.B);
        }

        /// <summary>
        /// Adding a Size treats its width and height as x and y offsets.
        /// </summary>
        public static EJ operator +(EJ left, Size right) {
            return new EJ(left.A + right.Width, left.B + right.Height);
        }

        public static EJ operator -(EJ left, EJ right) {
            return new EJ(left.A - right.A, left.B - right.B);
        }

        public static EJ operator -(EJ left, Point right) {
            return new EJ(left.A - right.X, left.B - right.Y);
        }

        public static EJ operator -(Point left, EJ right) {
            return new EJ(left.X - right.A, left.Y - right.B);
        }

        public static EJ operator -(EJ left, Size right) {
            return new EJ(left.A - right.Width, left.B - right.Height);
        }

        public bool I {
            get {
                return ((this.A == 0) && (this.B == 0));
            }
        }

        public static EJ J {
            get {
                return empty;
            }
        }

        /// <summary>
        /// Snaps the point down to a multiple of the cell size using the % remainder, then returns
        /// it: 23,47 with a 10 by 20 cell becomes 20,40. A negative coordinate moves toward zero,
        /// so -3 becomes 0. A zero width or height throws DivideByZeroException.
        /// </summary>
        public EJ K(Size cell) {
            this.A -= this.A % cell.Width;
            this.B -= this.B % cell.Height;
            return this;
        }

        public EJ K(int width, int height) {
            this.A -= this.A % width;
            this.B -= this.B % height;
            return this;
        }

        public void L(int x, int y) {
            this.A += x;
            this.B += y;
        }

        public void L(EJ offset) {
            this.A += offset.A;
            this.B += offset.B;
        }

        public void L(int amount) {
            this.A += amount;
            this.B += amount;
        }

        /// <summary>
        /// Scales using Math.Round's rounding to even: 5 × 0.5 = 2.5 gives 2, and 3 × 0.5 = 1.5
        /// also gives 2.
        /// </summary>
        public void M(double factor) {
            this.A = (int)Math.Round((double)(this.A * factor));
            this.B = (int)Math.Round((double)(this.B * factor));
        }

        public int N {
            get {
                return this.A;
            }
            set {
                this.A = value;
            }
        }

        public int O {
            get {
                return this.B;
            }
            set {
                this.B = value;
            }
        }

        // Readable names of the same point (DisplayPoint).
        public static EJ Empty => J;
        public bool IsEmpty => this.I;
        public static EJ Subtract(EJ point, EJ offset) => point - offset;
        /// <summary>
        /// Uses the implicit conversion, giving width A and height B.
        /// </summary>
        public static Size ToSize(EJ point) => point;
        public static EJ FromPoint(Point point) => point;

        // Conversions as the skins call them: D hands a point on as a size or point value (EJ
        // converts to both), H is the offset from one point to another.
        public static EJ D(EJ point) {
            return point;
        }

        /// <summary>
        /// Returns the offset from origin to point: 30,40 from origin 10,15 gives 20,25.
        /// </summary>
        public static EJ H(EJ point, EJ origin) {
            return point - origin;
        }
    }
}
