/*
 * Mutable integer rectangle stored as edges: A is left, B top, C right and D bottom, and width and
 * height are derived as C - A and D - B. It converts implicitly to and from Rectangle and
 * RectangleF and compares by edges with both DJ and Rectangle. The mutators work in place, so they
 * change a variable but not a copy such as a property result. Several members are aliases of one
 * another. Setters differ in whether they move the whole rectangle or a single edge.
 */
using System;
using System.Drawing;
using TelsaNex.Drawing;

namespace A {
    internal struct DJ {
        internal int A;
        internal int B;
        internal int C;
        internal int D;

        public DJ(int left, int top, int right, int bottom) {
            this.A = left;
            this.B = top;
            this.C = right;
            this.D = bottom;
        }

        /// <summary>
        /// The location-and-size constructors compute right and bottom from the size, so a zero
        /// size gives A = C and B = D.
        /// </summary>
        public DJ(EJ location, Size size) {
            this.A = location.A;
            this.B = location.B;
            this.C = this.A + size.Width;
            this.D = this.B + size.Height;
        }

        public DJ(int left, int top, Size size) {
            this.A = left;
            this.B = top;
            this.C = this.A + size.Width;
            this.D = this.B + size.Height;
        }

        public DJ(EJ location, int width, int height) {
            this.A = location.A;
            this.B = location.B;
            this.C = this.A + width;
            this.D = this.B + height;
        }

        public DJ(int width, int height) {
            this.A = 0;
            this.B = 0;
            this.C = width;
            this.D = height;
        }

        public DJ(int size) {
            this.A = 0;
            this.B = 0;
            this.C = size;
            this.D = size;
        }

        public DJ(EJ size) {
            this.A = 0;
            this.B = 0;
            this.C = size.N;
            this.D = size.O;
        }

        public DJ(Size size) {
            this.A = 0;
            this.B = 0;
            this.C = size.Width;
            this.D = size.Height;
        }

        /// <summary>
        /// Shared all-zero value returned by K and Empty, and by O when the rectangles are apart.
        /// </summary>
        internal static DJ E = new DJ(0, 0, 0, 0);

        public override string ToString() {
            // Prints the width and height derived from the edges, not the right and bottom edges.
            return string.Format("X={0} Y={1} Width={2} Height={3}", new object[4] { this.A, this.B, this.C - this.A, this.D - this.B });
        }

        public override bool Equals(object obj) {
            if (obj is DJ) {
                DJ other = (DJ)obj;
                return ((this.A == other.A) && (this.B == other.B) && (this.C == other.C) && (this.D == other.D));
            } else {
                return false;
            }
        }

        public override int GetHashCode() {
            // Mixes left, top, width and height, shifting the last three left by 13, 26 and 7 bits
            // and OR-ing each with a right shift. Rectangles with equal edges get equal hashes.
            return (this.HB ^ ((this.JB << 0x0d) | (this.JB >> 0x13)) ^ ((this.TB << 0x1a) | (this.TB >> 0x06)) ^ ((this.UB << 0x07) | (this.UB >> 0x19)));
        }

        public static bool operator ==(DJ left, DJ right) {
            return (((left.A == right.A) && (left.B == right.B) && (left.C == right.C)) && (left.D == right.D));
        }

        /// <summary>
        /// Comparisons with a Rectangle use its Left, Top, Right and Bottom, so a Rectangle and a
        /// DJ with the same edges are equal.
        /// </summary>
        public static bool operator ==(Rectangle left, DJ right) {
            return (((left.Left == right.A) && (left.Top == right.B) && (left.Right == right.C)) && (left.Bottom == right.D));
        }

        public static bool operator ==(DJ left, Rectangle right) {
            return (((right.Left == left.A) && (right.Top == left.B) && (right.Right == left.C)) && (right.Bottom == left.D));
        }

        public static bool operator !=(DJ left, DJ right) {
            return (((left.A != right.A) || (left.B != right.B) || (left.C != right.C)) || (left.D != right.D));
        }

        public static bool operator !=(DJ left, Rectangle right) {
            return (((right.Left != left.A) || (right.Top != left.B) || (right.Right != left.C)) || (right.Bottom != left.D));
        }

        public static bool operator !=(Rectangle left, DJ right) {
            return (((left.Left != right.A) || (left.Top != right.B) || (left.Right != right.C)) || (left.Bottom != right.D));
        }

        /// <summary>
        /// Width and height come from C - A and D - B, so an inverted DJ gives a negative width or
        /// height.
        /// </summary>
        public static implicit operator Rectangle(DJ rect) {
            return new Rectangle(rect.A, rect.B, rect.C - rect.A, rect.D - rect.B);
        }

        public static implicit operator RectangleF(DJ rect) {
            return new RectangleF((float)rect.A, (float)rect.B, (float)(rect.C - rect.A), (float)(rect.D - rect.B));
        }

        public static implicit operator DJ(Rectangle rect) {
            return new DJ(rect.Left, rect.Top, rect.Right, rect.Bottom);
        }

        public static implicit operator DJ(RectangleF rect) {
            // Each edge of a RectangleF is cast to int on its own, truncating toward zero. For
            // example, left 0.5 with width 10.9 gives edges 0 and 11.
            return new DJ((int)rect.Left, (int)rect.Top, (int)rect.Right, (int)rect.Bottom);
        }

        /// <summary>
        /// True only when all four edges are zero; a zero-sized rectangle elsewhere, such as
        /// 5,5,5,5, is not I.
        /// </summary>
        public bool I {
            get {
                return ((this.A == 0) && (this.B == 0) && (this.C == 0) && (this.D == 0));
            }
        }

        /// <summary>
        /// True only for a positive width and height, so an inverted rectangle with C &lt; A is not
        /// J.
        /// </summary>
        public bool J {
            get {
                return ((this.C - this.A > 0) && (this.D - this.B > 0));
            }
        }

        public static DJ K {
            get {
                return E;
            }
        }

        /// <summary>
        /// Moves the rectangle to the origin while keeping its size: 10,20,40,50 becomes 0,0,30,30.
        /// </summary>
        public void L() {
            this.C -= this.A;
            this.D -= this.B;
            this.A = 0;
            this.B = 0;
        }

        /// <summary>
        /// Containment includes the right and bottom edges, so the point (C, D) counts as inside.
        /// </summary>
        public bool M(EJ point) {
            return ((point.A >= this.A) && (point.A <= this.C) && (point.B >= this.B) && (point.B <= this.D));
        }

        public bool M(int x, int y) {
            return ((x >= this.A) && (x <= this.C) && (y >= this.B) && (y <= this.D));
        }

        public bool M(DJ rect) {
            return ((rect.A >= this.A) && (rect.C <= this.C) && (rect.B >= this.B) && (rect.D <= this.D));
        }

        /// <summary>
        /// Overlap is strict, so rectangles that only share an edge don't count. rect.HB is its
        /// left edge.
        /// </summary>
        public bool N(DJ rect) {
            return ((rect.HB < this.C) && (this.A < rect.C) && (rect.B < this.D) && (this.B < rect.D));
        }

        /// <summary>
        /// Intersection: (0,0,10,10) with (5,5,20,20) gives (5,5,10,10). Rectangles that only touch
        /// give a zero-width or zero-height result rather than K; K is returned only when they are
        /// apart.
        /// </summary>
        public static DJ O(DJ first, DJ second) {
            int left = Math.Max(first.HB, second.HB);
            int right = Math.Min(first.C, second.C);
            int top = Math.Max(first.JB, second.JB);
            int bottom = Math.Min(first.D, second.D);
            if ((right >= left) && (bottom >= top)) {
                return new Rectangle(left, top, right - left, bottom - top);
            }
            return K;
        }

        /// <summary>
        /// P grows outward and Q shrinks inward by the amount given for each side. The two-value
        /// forms apply the horizontal amount to left and right and the vertical amount to top and
        /// bottom.
        /// </summary>
        public void P(int amount) {
            this.A -= amount;
            this.B -= amount;
            this.C += amount;
            this.D += amount;
        }

        public void P(int horizontal, int vertical) {
            this.A -= horizontal;
            this.B -= vertical;
            this.C += horizontal;
            this.D += vertical;
        }

        public void P(int left, int top, int right, int bottom) {
            this.A -= left;
            this.B -= top;
            this.C += right;
            this.D += bottom;
        }

        public void P(Size size) {
            this.A -= size.Width;
            this.B -= size.Height;
            this.C += size.Width;
            this.D += size.Height;
        }

        public void P(Margins margins) {
            this.A -= margins.Left;
            this.B -= margins.Top;
            this.C += margins.Right;
            this.D += margins.Bottom;
        }

        public void Q(int amount) {
            this.A += amount;
            this.B += amount;
            this.C -= amount;
            this.D -= amount;
        }

        public void Q(int horizontal, int vertical) {
            this.A += horizontal;
            this.B += vertical;
            this.C -= horizontal;
            this.D -= vertical;
        }

        public void Q(int left, int top, int right, int bottom) {
            this.A += left;
            this.B += top;
            this.C -= right;
            this.D -= bottom;
        }

        public void Q(Size size) {
            this.A += size.Width;
            this.B += size.Height;
            this.C -= size.Width;
            this.D -= size.Height;
        }

        public void Q(Margins margins) {
            this.A += margins.Left;
            this.B += margins.Top;
            this.C -= margins.Right;
            this.D -= margins.Bottom;
        }

        /// <summary>
        /// Scales all four edges using Math.Round's default rounding to even: 3 × 0.5 = 1.5 gives
        /// 2, and 5 × 0.5 = 2.5 also gives 2.
        /// </summary>
        public void R(double factor) {
            this.A = (int)Math.Round((double)(this.A * factor));
            this.B = (int)Math.Round((double)(this.B * factor));
            this.C = (int)Math.Round((double)(this.C * factor));
            this.D = (int)Math.Round((double)(this.D * factor));
        }

        /// <summary>
        /// S and T move only the right and bottom edges, keeping the top-left. Their four-value
        /// forms do the same as P and Q.
        /// </summary>
        public void S(int width, int height) {
            this.C += width;
            this.D += height;
        }

        public void S(EJ size) {
            this.C += size.N;
            this.D += size.O;
        }

        public void S(Point size) {
            this.C += size.X;
            this.D += size.Y;
        }

        public void S(Size size) {
            this.C += size.Width;
            this.D += size.Height;
        }

        public void S(int left, int top, int right, int bottom) {
            this.A -= left;
            this.B -= top;
            this.C += right;
            this.D += bottom;
        }

        public void T(int width, int height) {
            this.C -= width;
            this.D -= height;
        }

        public void T(Size size) {
            this.C -= size.Width;
            this.D -= size.Height;
        }

        public void T(int left, int top, int right, int bottom) {
            this.A += left;
            this.B += top;
            this.C -= right;
            this.D -= bottom;
        }

        /// <summary>
        /// U offsets all four edges, keeping the size.
        /// </summary>
        public void U(int x, int y) {
            this.A += x;
            this.B += y;
            this.C += x;
            this.D += y;
        }

        public void U(EJ offset) {
            this.A += offset.A;
            this.B += offset.B;
            this.C += offset.A;
            this.D += offset.B;
        }

        public void U(Size offset) {
            this.A += offset.Width;
            this.B += offset.Height;
            this.C += offset.Width;
            this.D += offset.Height;
        }

        /// <summary>
        /// V through CB move the rectangle, keeping its size, so that one edge or corner lines up
        /// with the same edge or corner of bounds: V left, W top, X right, Y bottom, Z top-left, AB
        /// top-right, BB bottom-right and CB bottom-left.
        /// </summary>
        public void V(DJ bounds) {
            int width = this.C - this.A;
            this.A = bounds.A;
            this.C = this.A + width;
        }

        public void W(DJ bounds) {
            int height = this.D - this.B;
            this.B = bounds.B;
            this.D = this.B + height;
        }

        public void X(DJ bounds) {
            int width = this.C - this.A;
            this.C = bounds.C;
            this.A = this.C - width;
        }

        public void Y(DJ bounds) {
            int height = this.D - this.B;
            this.D = bounds.D;
            this.B = this.D - height;
        }

        public void Z(DJ bounds) {
            int width = this.C - this.A;
            int height = this.D - this.B;
            this.A = bounds.A;
            this.B = bounds.B;
            this.C = this.A + width;
            this.D = this.B + height;
        }

        public void AB(DJ bounds) {
            int width = this.C - this.A;
            int height = this.D - this.B;
            this.C = bounds.C;
            this.B = bounds.B;
            this.A = this.C - width;
            this.D = this.B + height;
        }

        public void BB(DJ bounds) {
            int width = this.C - this.A;
            int height = this.D - this.B;
            this.C = bounds.C;
            this.D = bounds.D;
            this.A = this.C - width;
            this.B = this.D - height;
        }

        public void CB(DJ bounds) {
            int width = this.C - this.A;
            int height = this.D - this.B;
            this.A = bounds.A;
            this.D = bounds.D;
            this.C = this.A + width;
            this.B = this.D - height;
        }

        /// <summary>
        /// Centers horizontally with integer division: width 10 in bounds 0 to 25 gives A = 0 + 15
        /// / 2 = 7 and C = 17.
        /// </summary>
        public void DB(DJ bounds) {
            int width = this.C - this.A;
            this.A = bounds.A + ((bounds.TB - width) / 2);
            this.C = this.A + width;
        }

        public void EB(DJ bounds) {
            int height = this.D - this.B;
            this.B = bounds.B + ((bounds.UB - height) / 2);
            this.D = this.B + height;
        }

        public void FB(DJ bounds) {
            int width = this.C - this.A;
            int height = this.D - this.B;
            this.B = bounds.B + ((bounds.UB - height) / 2);
            this.D = this.B + height;
            this.A = bounds.A + ((bounds.TB - width) / 2);
            this.C = this.A + width;
        }

        /// <summary>
        /// Reads the rows of ContentAlignment's bits: a value in the low nibble is top, one in
        /// 0xf00 is bottom, and anything else is middle. The value is shifted down so that 1, 2 and
        /// 4 pick left, center and right. For example, MiddleRight (0x40) is centered vertically,
        /// becomes 4 and is aligned right.
        /// </summary>
        public void GB(DJ bounds, ContentAlignment alignment) {
            int value = (int)alignment;
            if ((value & 0x0f) != 0) {
                this.W(bounds);
            } else if ((value & 0xf00) != 0) {
                value = value >> 8;
                this.Y(bounds);
            } else {
                value = value >> 4;
                this.EB(bounds);
            }
            if (value == 1) {
                this.V(bounds);
            } else if (value == 4) {
                this.X(bounds);
            } else if (value == 2) {
                this.DB(bounds);
            }
        }

        /// <summary>
        /// HB moves the rectangle horizontally, keeping its width, so setting it to 5 on edges 10
        /// to 40 gives 5 to 35. IB sets the left edge alone, so the width changes. JB and KB do the
        /// same vertically.
        /// </summary>
        public int HB {
            get {
                return this.A;
            }
            set {
                this.C = value + (this.C - this.A);
                this.A = value;
            }
        }

        public int IB {
            get {
                return this.A;
            }
            set {
                this.A = value;
            }
        }

        public int JB {
            get {
                return this.B;
            }
            set {
                this.D = value + (this.D - this.B);
                this.B = value;
            }
        }

        public int KB {
            get {
                return this.B;
            }
            set {
                this.B = value;
            }
        }

        /// <summary>
        /// LB and MB set the right and bottom edges alone.
        /// </summary>
        public int LB {
            get {
                return this.C;
            }
            set {
                this.C = value;
            }
        }

        public int MB {
            get {
                return this.D;
            }
            set {
                this.D = value;
            }
        }

        /// <summary>
        /// NB and OB are both the top-left corner.
        /// </summary>
        public EJ NB {
            get {
                return new EJ(this.A, this.B);
            }
            set {
                this.A = value.A;
                this.B = value.B;
            }
        }

        public EJ OB {
            get {
                return new EJ(this.A, this.B);
            }
            set {
                this.A = value.A;
                this.B = value.B;
            }
        }

        /// <summary>
        /// PB is the top-right corner, and its setter reads N and O, which are EJ's aliases of A
        /// and B. QB is the bottom-right corner and RB the bottom-left.
        /// </summary>
        public EJ PB {
            get {
                return new EJ(this.C, this.B);
            }
            set {
                this.C = value.N;
                this.B = value.O;
            }
        }

        public EJ QB {
            get {
                return new EJ(this.C, this.D);
            }
            set {
                this.C = value.A;
                this.D = value.B;
            }
        }

        public EJ RB {
            get {
                return new EJ(this.A, this.D);
            }
            set {
                this.A = value.N;
                this.D = value.O;
            }
        }

        /// <summary>
        /// Setting the size, or TB or UB, keeps the top-left and moves the right or bottom edge.
        /// </summary>
        public Size SB {
            get {
                return new Size(this.C - this.A, this.D - this.B);
            }
            set {
                this.C = this.A + value.Width;
                this.D = this.B + value.Height;
            }
        }

        public int TB {
            get {
                return (this.C - this.A);
            }
            set {
                this.C = this.A + value;
            }
        }

        public int UB {
            get {
                return (this.D - this.B);
            }
            set {
                this.D = this.B + value;
            }
        }

        // Readable names of the same rectangle (DisplayObject).
        public int Width => this.TB;
        public int Height => this.UB;
        public Size Size => this.SB;
        public bool IsValid => this.J;
        public bool IsEmpty => this.I;
        public EJ Location => this.NB;

        // Readable names of the same rectangle (Rect).
        public bool HasSize => this.J;
        public int Left => this.IB;
        public int Top => this.KB;
        public int Right => this.LB;
        public int Bottom => this.MB;
        /// <summary>
        /// Convert, ToRectangle and CreateDisplayObject all go through the implicit conversions
        /// above.
        /// </summary>
        public static Rectangle Convert(DJ rect) => rect;
        public static DJ Convert(Rectangle rect) => rect;
        public static DJ Empty => K;
        public void Deflate(int amount) => this.Q(amount);
        public void Deflate(int left, int top, int right, int bottom) => this.Q(left, top, right, bottom);
        public static Rectangle ToRectangle(DJ rect) => rect;
        public static DJ CreateDisplayObject(Rectangle rect) => rect;

        // Conversions and tests as the skins call them.
        public static DJ H(Rectangle rect) {
            return rect;
        }

        public static Rectangle H(DJ rect) {
            return rect;
        }

        /// <summary>
        /// Builds a rectangle at the origin with the given size.
        /// </summary>
        public static DJ H(Size size) {
            return new DJ(size);
        }

        /// <summary>
        /// True when the two rectangles overlap; rectangles that only touch do not.
        /// </summary>
        public static bool F(DJ first, DJ second) {
            return first.A < second.C && second.A < first.C && first.B < second.D && second.B < first.D;
        }
    }
}
