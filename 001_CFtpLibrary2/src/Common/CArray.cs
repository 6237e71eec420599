/*
 * Grows or shrinks an array by one element and returns a new array, so callers must assign the
 * result back; a null array counts as empty.
 */
using System;

namespace CFtpLibrary2.Common
{
    /// <summary>
    /// Array helpers; the arrays they take start as null.
    /// </summary>
    public static class CArray
    {
        /// <summary>
        /// Example: null gives { item }; { a, b } gives { a, b, item }.
        /// </summary>
        public static T[] AddToArray<T>(T[] array, T item)
        {
            int length = array == null ? 0 : array.Length;
            T[] result = new T[length + 1];
            if (length > 0)
            {
                Array.Copy(array, result, length);
            }
            result[length] = item;
            return result;
        }

        /// <summary>
        /// A null array or an out-of-range index returns the same instance unchanged; removing
        /// index 1 from { a, b, c } gives { a, c }.
        /// </summary>
        public static T[] RemoveFromArray<T>(T[] array, int index)
        {
            if (array == null || index < 0 || index >= array.Length)
            {
                return array;
            }
            T[] result = new T[array.Length - 1];
            Array.Copy(array, 0, result, 0, index);
            Array.Copy(array, index + 1, result, index, array.Length - index - 1);
            return result;
        }
    }
}
