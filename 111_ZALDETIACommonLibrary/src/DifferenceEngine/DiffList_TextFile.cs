using System;
using System.IO;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
    public class DiffList_TextFile : IDiffList
    {
        // *** IMPORTANT INFORMATION ***
        // The following code uses the readline method which only breaks on 
        // the carriage return or linefeed characters. If someone chooses to use 
        // another character as a line separator then nothing will match.
        // ASCII Characters: 10=LineFeed 13=CarriageReturn

        const int m_cMaxLineLength = 1024;

        private List<TextLine> m_lstLines;

        /// <summary>
        /// The whole file is read into memory in one pass. An empty file gives a list with no
        /// lines.
        /// </summary>
        public DiffList_TextFile( string fileName )
        {
            m_lstLines = new List<TextLine>();
            using (StreamReader textFile = new StreamReader(fileName))
            {
                string line;
                while ((line = textFile.ReadLine()) != null)
                {
                    // Any line longer than 1024 characters makes the constructor throw, and no
                    // partial list is kept.
                    if (line.Length > m_cMaxLineLength)
                        throw new InvalidOperationException(string.Format("File contains a line greater than {0} characters.", m_cMaxLineLength.ToString()));
                    this.m_lstLines.Add(new TextLine(line));
                }
            }
        }

        public int Count()
        {
            return m_lstLines.Count;
        }

        /// <summary>
        /// The index must be in the range 0 to Count() - 1, otherwise the List indexer throws.
        /// </summary>
        public IComparable GetByIndex( int index )
        {
            return m_lstLines[index];
        }
    }
}
