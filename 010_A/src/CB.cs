/*
 * Extends D with two IK-based drawing calls, TI and GJ properties, and an IK test.
 */
namespace A
{
    internal interface CB : D
    {
        void TC(QJ s, DJ n, IK m, RL c);
        void UC(QJ s, DJ n, IK m, SL ab);
        TI YB { get; }
        GJ AC { get; }
        bool LC(IK m );
    }
}
