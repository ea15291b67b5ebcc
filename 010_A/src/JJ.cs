/*
 * Struct of two uint and five int fields with read-only named views; TrackPosition alone can be
 * written.
 */
namespace A
{
    internal struct JJ
    {
        public uint A;
        public uint B;
        public int ml;
        public int mm;
        public int C;
        public int D;
        public int E;

        // Readable names of the same fields (ScrollInfo).
        public uint Mask => this.B;
        public int Minimum => this.ml;
        public int Maximum => this.mm;
        public int Page => this.C;
        public int Position => this.D;
        /// <summary>
        /// Assigning this stores straight into E; every other field must be set directly.
        /// </summary>
        public int TrackPosition
        {
            get => this.E;
            set => this.E = value;
        }
    }
}
