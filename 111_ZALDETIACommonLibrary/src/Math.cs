/*
 * Clamps a float into a range, applying the upper bound before the lower one.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    // Extensions to the standard Framework Math class.
    public class MathExtensions
    {
        /// <summary>
        /// If fMin exceeds fMax, fMin wins: BoundF(5, 4, 3) first gives 3, then 4. NaN passes
        /// through unchanged.
        /// </summary>
        public static float BoundF(float fVal, float fMin, float fMax)
        {
            float fRet = fVal;
            fRet = fRet > fMax ? fMax : fRet;
            fRet = fRet < fMin ? fMin : fRet;
            return fRet;
        }
    }
}
