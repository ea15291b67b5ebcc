namespace A
{
    /// <summary>System colour indices by their Windows names, with the values of CH.</summary>
    internal enum ColorIndex
    {
        WindowFrame = 6,
    }
}
