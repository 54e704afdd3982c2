/*
 * Wraps a ten-element int array so callers index it from 1 to 10, and adds copying, enumeration in
 * storage order, and slot-by-slot equality operators; the clone and both operators assume exactly
 * ten elements.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Numerics;

namespace Program1
{
    public sealed partial class OneBasedIntArray : IEnumerable, IEnumerable<int>
    {
        public int[] NullBasedArray;
        public OneBasedIntArray()
        {
            NullBasedArray = new int[10];
        }
        public OneBasedIntArray Clone()
        {
            OneBasedIntArray source = new OneBasedIntArray();
            // Copies all ten values, so later writes to either instance leave the other unchanged.
            Array.Copy(NullBasedArray, source.NullBasedArray, 10);
            return source;
        }

        [System.Runtime.CompilerServices.IndexerName("index")]
        internal int this[int param]
        {
            // Index 1 reads slot 0 and 10 reads slot 9; 0 or 11 throws IndexOutOfRangeException.
            get => NullBasedArray[param - 1];
            set => NullBasedArray[param - 1] = value;
        }
        public System.Collections.IEnumerator GetEnumerator()
        {
            return NullBasedArray.GetEnumerator();
        }
        IEnumerator<int> IEnumerable<int>.GetEnumerator()
        {
            return ((IEnumerable<int>)NullBasedArray).GetEnumerator();
        }
        public static bool operator ==(OneBasedIntArray a, OneBasedIntArray b)
        {
            int index = 0;
            while (index < 10)
            {
                // Stops at the first differing slot; a null operand throws NullReferenceException.
                if (a.NullBasedArray[index] != b.NullBasedArray[index])
                    return false;
                index += 1;
            }
            return true;
        }
        public static bool operator !=(OneBasedIntArray a, OneBasedIntArray b)
        {
            int i = 0;
            while (i < 10)
            {
                // Mirrors ==, returning true at the first difference.
                if (a.NullBasedArray[i] != b.NullBasedArray[i])
                    return true;
                i += 1;
            }
            return false;
        }
    }
}
