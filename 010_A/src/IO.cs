/*
 * Four bool properties; B is read-only and the other three are settable.
 */
namespace A
{
    internal interface IO
    {
        bool A { get; set; }
        bool B { get; }
        bool C { get; set; }
        bool D { get; set; }
    }
}
