using System;

namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
    /// <summary>
    /// One line of a text file, compared by its text (ordinal).
    /// </summary>
    public class TextLine : IComparable
    {
        public string Line;

        public TextLine(string str)
        {
            Line = str;
        }

        public int CompareTo(object obj)
        {
            return string.CompareOrdinal(Line, ((TextLine)obj).Line);
        }
    }
}
