/*
 * Holds nine public delegate fields, one each of the types CI through KI.
 */
namespace A
{
    internal struct LI
    {
        public CI A;
        public DI mc;
        public EI md;
        public FI me;
        public GI mf;
        public HI mg;
        public II mh;
        public JI mi;
        public KI mj;
    }
}
