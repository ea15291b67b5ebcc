using System.Runtime.CompilerServices;

// The part's tests (tests/SkinTests) reach its internal types.
[assembly: InternalsVisibleTo("SkinTests")]
