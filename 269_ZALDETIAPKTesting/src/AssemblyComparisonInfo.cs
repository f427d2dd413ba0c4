/*
 * Pairs a MultilevelBom with its place in a tree: a slash-separated Path, a Depth and Index, and
 * an AssemblyCount that tells same-named siblings apart. BOMVarianceExceptionHelpers builds these
 * and matches primary and compare entries by Path and assembly name.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
    public class AssemblyComparisonInfo
    {
        #region private variables...
        MultilevelBom m_oAssembly;
        int m_iDepth;
        int m_iIndex;
        string m_sPath;
        #endregion

        #region constructor...
        public AssemblyComparisonInfo()
        {
        }

        /// <summary>
        /// Leaves Depth and Index at 0; the other constructor leaves AssemblyCount at 0.
        /// </summary>
        public AssemblyComparisonInfo(MultilevelBom assembly, string path, int assemblyCount)
        {
            this.Assembly = assembly;
            this.Path = path;
            this.AssemblyCount = assemblyCount;
        }

        public AssemblyComparisonInfo(MultilevelBom assembly, int depth, int index, string path)
        {
            this.Assembly = assembly;
            this.Depth = depth;
            this.Index = index;
            this.Path = path;
        }
        #endregion
                
        #region public properties...
        public MultilevelBom Assembly
        {
            get { return m_oAssembly; }
            set { m_oAssembly = value; }
        }

        public int Depth
        {
            get { return m_iDepth; }
            set { m_iDepth = value; }
        }

        public int Index
        {
            get { return m_iIndex; }
            set { m_iIndex = value; }
        }

        public string Path
        {
            get { return m_sPath; }
            set { m_sPath = value; }
        }

        /// <summary>
        /// Zero for a name seen once; repeats get 2, 3 and so on, and the first of a repeated name
        /// is later raised to 1.
        /// </summary>
        public int AssemblyCount { get; set; }
        #endregion

        #region public helper methods...
        /// <summary>
        /// Formats as "(depth,index)"; depth 2 and index 5 give "(2,5)".
        /// </summary>
        public static string GetPath(int depth, int index)
        {
            return string.Format("({0},{1})", depth, index);
        }
        #endregion
    }
}
