/*
 * Centres a string within a fixed width, cutting it to that width first when it is longer.
 */
#pragma warning disable CS0108, CS0162, CS0219, CS0414, CS1030, CS1587, CS1591, CS1573, IDE1006


namespace FenvoTia
{
    public static class StringExtensions
    {
        public static string PadBoth(this string str, int length)
        {
            if (str.Length > length)
            {
                str = str.Substring(0, length);
            }

            int spaces = length - str.Length;
            // For example, "abc" at length 8 gives spaces 5 and padLeft 5, so the result is "  abc
            // ": any odd space goes to the right.
            int padLeft = spaces / 2 + str.Length;
            return str.PadLeft(padLeft).PadRight(length);
        }
    }
}
