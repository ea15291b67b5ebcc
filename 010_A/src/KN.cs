/*
 * Interface declaring a single parameterless void method named A.
 */
namespace A
{
    internal interface KN
    {
        void A();
    }
}
