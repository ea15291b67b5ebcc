/*
 * Event handler delegate receiving a sender object and a KM argument.
 */
namespace A
{
    internal delegate void JM(object sender, KM e);
}
