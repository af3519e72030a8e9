/*
 * Empties a COM VBA.Collection by removing each item by index, last first.
 */
using System;

using VBA;

using DbCapCommon;



namespace RalneMex
{


    public class VBCOMSupport
    {
        //==================================================================================================
        //**                                     COM INTERROP FUNCTIONS
        //==================================================================================================

        public static void PurgeCollection(VBA.Collection col)
        {
            int n_count = 0;
            n_count = col.Count();
            // Counting down keeps the remaining 1-based indexes valid, since removing an item
            // shifts later items down.
            for (int i = n_count; i >= 1; i--)
            {
                // Remove takes the index by ref as an object.
                object o = i;
                col.Remove(ref o);
            }
        }
    }
}
