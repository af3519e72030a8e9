/*
 * Declares the contract for a named string value with integer Left, Top, Width and Height, plus an
 * integer data location.
 */
using System;

namespace RalneMex
{
    public interface IDocumentData
    {
        String Name { get; set; }
        String Value { get; set; }
        int Left { get; set; }
        int Top { get; set; }
        int Width { get; set; }
        int Height { get; set; }

        int DataLocation { get; set; }
    }
}
