/*
 * Part of the Windowset class that handles mull bookkeeping and call-size lookups. ReplaceAllMulls
 * rebuilds every window's four mull lists from new vertical and horizontal mull lists, and gathers
 * the interior mulls into the windowset's own list. The call-size lookup picks the smallest
 * visible width or height answer that fits the windowset's size, and can prefer a given backend
 * name. Grid call sizes come from the library object, and errors go through the shared error
 * handler. A static helper builds a display identifier from the brand and from each windowset in a
 * list.
 */
using System;



using System.Collections.Generic;

using System.Linq;


using ZALDETIA.CommonLibrary;

using WeltaRia.Data;
using ZALDETIA.PKError;





namespace WeltaRia

{
    public partial class Windowset : AWindowset

    {

        /// <summary>
        /// This replaces all mull links rather than merging them. Every list is cleared first, so
        /// any mull not in NewVMulls or NewHMulls is dropped from the windows and from this
        /// windowset. The windowset-level HmullsCustom, LeftMulls and RightMulls lists are cleared
        /// here and not refilled by this method.
        /// </summary>
        private void ReplaceAllMulls(MullList NewVMulls, MullList NewHMulls)

        {

            this.mulls.Clear();

            this.HmullsCustom.Clear();

            this.LeftMulls.Clear();

            this.RightMulls.Clear();



            foreach (AWindow window in this.Windows)

            {

                window.TopMulls.Clear();

                window.BottomMulls.Clear();

                window.LeftMulls.Clear();

                window.RightMulls.Clear();

            }



            foreach (AWindow window in this.Windows)

            {

                // First the vertical mulls.

                foreach (Mull mull in NewVMulls)

                {

                    // A mull whose LeftWindows contain this window lies on the window's right
                    // side, and the reverse also holds. The LeftWindows test comes first, so a
                    // window listed on both sides gets the mull only in RightMulls.
                    if (mull.LeftWindows.Contains(window))

                    {

                        window.RightMulls.Add(mull);

                    }

                    else if (mull.RightWindows.Contains(window))

                    {

                        window.LeftMulls.Add(mull);

                        // If the window wide mull is on the left but the window is not in column 0 then the mull must be a vertical mull

                        if (!window.GridPositions.InColumnZero())

                        {

                            // A mull is collected only through a window to its right. AddUnique is
                            // used because several windows right of one mull can each reach it
                            // here.
                            this.mulls.AddUnique(mull);

                        }

                    }

                }

                // Now the horizontal mulls.

                foreach (Mull mull in NewHMulls)

                {

                    // Horizontal mulls mirror the vertical case. The window below a mull gets it
                    // in TopMulls, and only windows outside row zero add it to the windowset's
                    // interior mulls.
                    if (mull.BottomWindows.Contains(window))

                    {

                        window.TopMulls.Add(mull);

                        // If the window wide mull is on the top but the window is not in row 0 then the mull must be a horizontal mull

                        if (!window.GridPositions.InRowZero())

                        {

                            this.mulls.AddUnique(mull);

                        }

                    }

                    else if (mull.TopWindows.Contains(window))

                    {

                        window.BottomMulls.Add(mull);

                    }

                }

            }

        }



        public delegate void OnFillWindowsHandler(AWindowset windowset);



        public delegate void OnHMullAddedHandler(Mull mull);










        private enum WindowDirection

        {

            Left,

            Right

        }














        /// <summary>
        /// Returns an empty string for a null list. Otherwise it returns the brand name (or a
        /// single space when no brand matches) plus a comma, then each windowset's name and ID,
        /// plus the wide count when NumberWide is zero or more, joined by "; ". For brand X, set A
        /// (ID 5, 2 wide) and set B (ID 7, NumberWide -1), the result is "X,A - 5 - 2 wide; B - 7".
        /// </summary>
        public static string GetIdentifierForWindowSetList(WindowSetList windowSets)

        {

            string ret = string.Empty;



            if (windowSets != null)

            {

                CommonLibrary.Brands.Brand brand = null;

                if (windowSets.Count > 0)

                {

                    // The brand comes only from the first windowset's configuration and current
                    // brand ID, and is used for the whole list.
                    CommonLibrary.Brands.BrandList brands = windowSets[0].ParadigmPlusAppConfig.Brands;

                    if ((brands != null) && (windowSets[0].DataAccess != null))

                    {

                        brand = brands.Find(b => b.BrandID == windowSets[0].DataAccess.CurrentBrandID);

                    }

                }



                ret += (brand != null ? brand.DisplayName : " ") + ",";

                // This marks where the entries start, so the separator is written only before the
                // second and later entries.
                int previousLength = ret.Length;

                foreach (AWindowset ws in windowSets)

                {

                    if (ret.Length > previousLength)

                    {

                        ret += "; ";

                    }



                    ret += ws.DisplayName + " - " + ws.WSID.ToString() + (ws.NumberWide > -1 ? " - " + ws.NumberWide.ToString() + " wide" : string.Empty);

                }

            }



            return ret;

        }



        public override Dimension FindDimension(string DimensionName)

        {

            return this.dimensions[DimensionName];

        }



        public override WindowCallSizeAnswerDictionary GetWindowCallSizesForGrid(WindowList windows)

        {

            WindowCallSizeAnswerDictionary retval = null;

            try

            {

                // Without a library object no lookup happens, and null is returned.
                if (this.libraryobject != null)

                {

                    retval = this.libraryobject.GetWindowCallSizesForGrid(windows);

                }

            }

            catch (Exception oEx)

            {

                // When the shared handler reports the error as handled, the exception is swallowed
                // and null is returned. Otherwise it is rethrown with its original stack.
                if (!clsPKError.HandleError(oEx))

                    throw;

            }



            return retval;

        }



        #region Properties



        public override AddWindowsetMessage AddWindowset

        {

            get { return m_oAddWindowsetMessage; }

            set

            {

                // Assigning null stores a new empty message instead.
                if (value == null)

                {

                    m_oAddWindowsetMessage = new AddWindowsetMessage();

                }

                else

                {

                    m_oAddWindowsetMessage = value;

                }

            }

        }



        public override bool RequestRemoval { get; set; }



		public override bool AllowUserDelete { get; set; }

		#endregion



		#region Answer Methods



		public sealed override Answer GetCallSizeAnswer(MeasurementTypes Type)

        {

            // An empty backend name makes the lookup take the smallest fitting answer with no
            // backend preference.
            return GetCallSizeAnswer(Type, string.Empty);

        }







		/// <summary>
		/// Returns null for measurement types other than width and height, when the dimension is
		/// missing or hidden, or when no visible answer is at least the windowset's size. Example:
		/// width 30 with visible answers 24, 32 and 36 (backend B) gives 32 with no backend name,
		/// 36 for B, and 32 for a name no answer carries.
		/// </summary>
		public sealed override Answer GetCallSizeAnswer(MeasurementTypes Type, string BackendName)

        {

            Answer retval = null;

            Dimension oDim = null;



            float fSizeValue;

            switch (Type)

            {

                case MeasurementTypes.Width:

                    fSizeValue = this.Width;

                    break;

                case MeasurementTypes.Height:

                    fSizeValue = this.Height;

                    break;

                default:

                    return null;

            }



            oDim = this.Dimensions.FindByType(Type);

            if ((oDim != null) && oDim.Visible)

            {

                // Remove dim defaults, and find answers that are same or greater

                List<Answer> visibleAnswers = new List<Answer>();

                foreach (Answer thisAnswer in oDim.Answers)

                {

                    if (thisAnswer.Visible)

                        visibleAnswers.Add(thisAnswer);

                }



                // Ascending order puts the tightest fitting size first. Answers with equal values
                // keep their order from the dimension.
                IOrderedEnumerable<Answer> sortedQuestion =

                    from a in visibleAnswers

                    where a.FloatValue >= fSizeValue

                    orderby a.FloatValue

                    select a;



                if (string.IsNullOrEmpty(BackendName))

                {

                    foreach (Answer ans in sortedQuestion)

                    {

                        retval = ans;

                        break;

                    }

                }

                else

                {

                    foreach (Answer ans in sortedQuestion)

                    {

                        // The first, smallest matching answer wins. If
                        // no candidate carries that backend name, the smallest candidate is kept.
                        if (retval == null || ans.BackendName.Equals(BackendName))

                        {

                            retval = ans;

                            if (ans.BackendName.Equals(BackendName))
                                break;

                        }

                    }

                }

            }



            return retval;

        }







		#endregion



		#region Part candiate stuff



		public sealed override bool HardCodeFacingVisible { get; set; }

       

		#endregion

        



		public sealed override ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> Look { get; set; }



        public override ProductListSelectionParameters ProductListSelections { get; set; }

    }

}
