/*
 * Builds product list views that span several brands. For a product list backend name it loads
 * each brand's tiles and questions, merges them into combined lists and sorts them. It then
 * applies answer selections and search text as filters, counts tiles per answer and derives
 * allowed window sets. LoadAndFilterProductList shows the required order: load, then
 * SetAnswerSelections, then ApplyFiltersAndPopulateProductListTileCounts. Filtering works on sets
 * of combined tile ids: answers within a question are ORed, while questions and search terms are
 * ANDed. A null set means that filter places no restriction.
 */
using WeltaRia.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace WeltaRia.BusinessLogic
{
    public static class BusinessLogicProductLists
    {
        #region "Selection methods"

        /// <summary>
        /// Builds the selection for one chosen tile. It returns null if the parameters are null or
        /// incomplete, if no brand matches ProductListTileBrandID, if that brand lacks the named
        /// list, or if no tile is loaded. The main brand's first tile becomes the combined tile.
        /// Other brands are merged in only when their same-named list uses the same merge method.
        /// Answer selections are applied to the merged questions before sorting.
        /// </summary>
        public static ProductListSelections LoadProductListSelections(
            ProductListSelectionParameters productListParams, MultiBrandDataAccess allDataAccess)
        {
            if (productListParams == null || productListParams.IsMissingRequiredData)
                return null;

            var mainDataAccess = allDataAccess.ProductSelectionBrands.FirstOrDefault(x => x.CurrentBrandID == productListParams.ProductListTileBrandID);
            if (mainDataAccess == null)
                return null;

            // List backend names are compared ignoring case, the same way as in every other list
            // lookup in this class.
            var productList = mainDataAccess.GetProductLists().FirstOrDefault(x => string.Equals(x.BackendName, productListParams.ProductListBackendName, StringComparison.InvariantCultureIgnoreCase));
            if (productList == null)
                return null;

            // Passing the tile backend name narrows the load, and only the first returned tile
            // (index 0) is used.
            mainDataAccess.LoadProductList(productList.ID, productListParams.ProductListTileBackendName, out var mainTiles, out var mainQuestions);
            if (mainTiles.Count == 0)
                return null;

            // The combined id is 0 because this selection holds a single combined tile.
            var tile = new MultiBrandProductListTile(0, mainTiles[0], productList.TileMergeMethod, mainDataAccess.ConfiguratorImagesPath);
            var questions = new MultiBrandProductListQuestionList();
            questions.AddBrand(mainQuestions, mainDataAccess.CurrentBrandID, mainDataAccess.ConfiguratorImagesRelativePath);

            // With merge method None, only the main brand contributes tiles and questions.
            if (productList.TileMergeMethod != ProductListTileMergeMethods.None)
            {
                foreach (var alternateDataAccess in allDataAccess.ProductSelectionBrands)
                {
                    if (alternateDataAccess.CurrentBrandID != mainDataAccess.CurrentBrandID)
                    {
                        var alternateDataAccessProductList = alternateDataAccess.GetProductLists().FirstOrDefault
                            (x => string.Equals(x.BackendName, productListParams.ProductListBackendName, StringComparison.InvariantCultureIgnoreCase));
                        if (alternateDataAccessProductList != null && alternateDataAccessProductList.TileMergeMethod == productList.TileMergeMethod)
                        {
                            // Any merge method other than BackendName throws here, but only once
                            // another brand has a same-named list using that method.
                            if (productList.TileMergeMethod != ProductListTileMergeMethods.BackendName)
                            {
                                // Right now only ProductListTileMergeMethods.BackendName is supported
                                throw new NotSupportedException("Only merging product list tiles by backend name is supported.");
                            }
                            alternateDataAccess.LoadProductList(alternateDataAccessProductList.ID, productListParams.ProductListTileBackendName, out var alternateTiles, out var alternateQuestions);
                            // A brand whose list yields no tile adds neither a tile nor questions.
                            if (alternateTiles.Count > 0)
                            {
                                tile.AddBrand(alternateTiles[0]);
                                questions.AddBrand(alternateQuestions, alternateDataAccess.CurrentBrandID, alternateDataAccess.ConfiguratorImagesRelativePath);
                            }
                        }
                    }
                }
            }

            // set selections
            SetAnswerSelections(questions, productListParams.SelectedAnswers, out var invalidAnswers);

            // Sorting happens once, after every brand's questions are added.
            questions.SortAfterAddingBrands();

            var retVal = new ProductListSelections(tile, questions, productListParams);
            return retVal;
        }

        /// <summary>
        /// Marks each answer IsSelected by matching (question backend name, answer backend name)
        /// pairs against a copy of selectedAnswers, using case-sensitive equality. Every unmatched
        /// answer is set to false, which clears earlier selections. A null input selects nothing.
        /// Input entries that match no answer are returned as invalidAnswers.
        /// </summary>
        private static void SetAnswerSelections(MultiBrandProductListQuestionList allQuestions,
            IReadOnlyList<ProductListSelectedAnswer> selectedAnswers, out List<ProductListSelectedAnswer> invalidAnswers)
        {
            var unusedAnswers = selectedAnswers == null ? new List<ProductListSelectedAnswer>() : new List<ProductListSelectedAnswer>(selectedAnswers);

            foreach (var question in allQuestions)
            {
                foreach (var answer in question.Answers)
                {
                    // Each match removes one entry, so a later answer with the same pair of names
                    // stays unselected unless the input repeats that pair.
                    int index = unusedAnswers.FindIndex(x => x.QuestionBackendName == question.BackendName && x.AnswerBackendName == answer.BackendName);
                    if (index >= 0)
                    {
                        unusedAnswers.RemoveAt(index);
                        answer.IsSelected = true;
                    }
                    else
                    {
                        answer.IsSelected = false;
                    }
                }
            }

            // Whatever is left over matched no question and answer pair in allQuestions.
            invalidAnswers = unusedAnswers;
        }

        #endregion

        #region "Client/Owner/Preview modes"


        /// <summary>
        /// Loads the full, unfiltered list from every brand that has a list with this backend name,
        /// matched ignoring case. Brands returning no tiles are skipped entirely. Tiles are merged
        /// by each brand's merge method, and both lists are sorted only after all brands are added.
        /// Both outputs are new, non-null lists.
        /// </summary>
        public static void LoadProductList(
            MultiBrandDataAccess allDataAccess, 
            string productListBackendName, 
            out MultiBrandProductListQuestionList questions, 
            out MultiBrandProductListTileList tiles)
        {
            questions = new MultiBrandProductListQuestionList();
            tiles = new MultiBrandProductListTileList();

            foreach (var dataAccess in allDataAccess.ProductSelectionBrands)
            {
                var productList = dataAccess.GetProductLists().FirstOrDefault(x => string.Equals(x.BackendName, productListBackendName, StringComparison.InvariantCultureIgnoreCase));
                if (productList != null)
                {
                    // A null tile backend name is passed here, unlike the single-tile load in
                    // LoadProductListSelections.
                    dataAccess.LoadProductList(productList.ID, null, out var dataAccessTiles, out var dataAccessQuestions);
                    if (dataAccessTiles.Count > 0)
                    {
                        tiles.AddBrand(dataAccessTiles, productList.TileMergeMethod, dataAccess.ConfiguratorImagesPath);
                        questions.AddBrand(dataAccessQuestions, dataAccess.CurrentBrandID, dataAccess.ConfiguratorImagesRelativePath);
                    }
                }
            }

            // Sorting must come after every AddBrand call.
            questions.SortAfterAddingBrands();
            tiles.SortAfterAddingBrands();
        }

        /// <summary>
        /// Loads the list, applies the selected answers, then filters by answers and search text.
        /// Selections must be set before filtering because the filter reads IsSelected.
        /// invalidAnswers returns the selected entries that matched no answer.
        /// </summary>
        public static void LoadAndFilterProductList(
            MultiBrandDataAccess dataAccess,
            string productListBackendName,
            out MultiBrandProductListQuestionList questions,
            out IReadOnlyList<MultiBrandProductListTile> visibleTiles,
            IReadOnlyList<ProductListSelectedAnswer> selectedAnswers,
            string searchString,
            out List<ProductListSelectedAnswer> invalidAnswers)
        {
            LoadProductList(dataAccess, productListBackendName, out questions, out var allTiles);
            SetAnswerSelections(questions, selectedAnswers, out invalidAnswers);

            var visibleTileIds = BusinessLogicProductLists.ApplyFiltersAndPopulateProductListTileCounts(dataAccess, productListBackendName, allTiles, questions, searchString);

            // A null id set means no filter restricted the tiles, so every tile is shown.
            if (visibleTileIds == null)
            {
                visibleTiles = allTiles;
            }
            else
            {
                visibleTiles = allTiles.Where(x => visibleTileIds.Contains(x.CombinedId)).ToList();
            }
        }

        /// <summary>
        /// Returns the combined ids of visible tiles, or null when nothing restricts them. It also
        /// sets AssociatedTileCount on every answer. Each question contributes one set, the union
        /// of its selected answers' tiles, or null if none is selected. A non-blank search adds one
        /// more set, and the result is the intersection of all sets. Example: Q1 has answer a {1,2}
        /// selected and b {3}, and Q2 has c {2,3} selected. The visible set is {1,2}∩{2,3} = {2}.
        /// </summary>
        public static HashSet<int> ApplyFiltersAndPopulateProductListTileCounts(
            MultiBrandDataAccess dataAccess,
            string productListBackendName,
            MultiBrandProductListTileList allTiles,
            MultiBrandProductListQuestionList allQuestions,
            string searchString)
        {
            // With no tiles, null is returned and answer counts are left untouched.
            if (allTiles.Count == 0)
            {
                return null;
            }

            // Populate the matching tile ids for each answer
            foreach (var question in allQuestions)
            {
                foreach (var answer in question.Answers)
                {
                    // Matching ids are computed only once and then kept on the answer for later
                    // calls.
                    if (answer.MatchingCombinedTilesIds == null)
                    {
                        answer.SetMatchingCombinedTilesIds(allTiles);
                    }
                }
            }

            // Make a list of the matching tile ids per question. Selected answers within each question are using OR logic
            var allQuestionSets = new List<HashSet<int>>();
            foreach (var question in allQuestions)
            {
                // The set stays null when the question has no selected answer, so that question
                // does not restrict the result.
                HashSet<int> questionSet = null;
                foreach (var answer in question.Answers)
                {
                    if (answer.IsSelected)
                    {
                        if (questionSet == null)
                        {
                            questionSet = new HashSet<int>(answer.MatchingCombinedTilesIds);
                        }
                        else
                        {
                            questionSet.UnionWith(answer.MatchingCombinedTilesIds);
                        }
                    }
                }
                allQuestionSets.Add(questionSet);  // null means show all
            }

            // Add the search string filter (searchString is optional, so if its emtpy or not there, will not apply)
            if (!string.IsNullOrWhiteSpace(searchString))
            {
                // The search string may contain quoted phrases, with multiple words, which acts as a single
                // search term.  e.g. "miami deep"
                // Any remaining text is treated as seperate search terms, e.g.  lowe's building product
                // We find matches for each term, and then apply AND logix
                // i.e. "miami deep" lowe's  will return  Miami Deep from Lowe's

                GetSearchTerms(searchString, out var searchWords, out var searchPhrases);

                // Search terms are the quoted phrases plus the remaining words. Each term's
                // matching set is intersected, so a term that matches nothing leaves no tiles
                // visible.
                if (searchWords.Count > 0 || searchPhrases.Count > 0)
                {
                    // The phrase list is reused as the combined term list, with words appended
                    // after phrases.
                    searchPhrases.AddRange(searchWords);
                    var searchTerms = searchPhrases;
                    var searchSets = searchTerms.Select(phrase => GetTilesMatchingPhrase(dataAccess, productListBackendName, allTiles, phrase)).ToList();
                    var searchSet = Intersection(searchSets);
                    allQuestionSets.Add(searchSet);
                }
            }

            // The search set sits after the question sets, so indexes below allQuestions.Count
            // still line up with questions.
            HashSet<int> visibleTileIds = Intersection(allQuestionSets);

            // Each answer's count is taken with its question's set replaced by that answer's tiles
            // alone, while other questions and the search set stay in place. From the example
            // above, b gives {3}∩{2,3} = 1 tile, a gives {1,2}∩{2,3} = 1 tile, and c gives
            // {1,2}∩{2,3} = 1 tile.
            for (int i = 0; i < allQuestions.Count; i++)
            {
                var currentQuestionIdSet = allQuestionSets[i];

                foreach (var answer in allQuestions[i].Answers)
                {
                    allQuestionSets[i] = answer.MatchingCombinedTilesIds;
                    answer.AssociatedTileCount = Intersection(allQuestionSets).Count; // Tile count if this choice is added
                }
                // Restoring the question's own set keeps later questions' counts based on the real
                // selections.
                allQuestionSets[i] = currentQuestionIdSet;
            }

            return visibleTileIds;
        }

        /// <summary>
        /// Returns the combined ids of tiles matching one search term. It merges two sources: each
        /// brand's keyword search, whose brand-local tile ids are converted to combined ids, and
        /// each combined tile's own text check. The result is their union.
        /// </summary>
        private static HashSet<int> GetTilesMatchingPhrase(MultiBrandDataAccess allDataAccess,
            string productListBackendName, MultiBrandProductListTileList allTiles, string textToMatch)
        {
            var retVal = new HashSet<int>();

            // Go thru for brand splecific tiles
            foreach (var dataAccess in allDataAccess.ProductSelectionBrands)
            {
                // Brands that added no tiles have no id map and are skipped.
                if (allTiles.BrandIdToTileIdToCombinedId.ContainsKey(dataAccess.CurrentBrandID))
                {
                    var productList = dataAccess.GetProductLists().FirstOrDefault(x => string.Equals(x.BackendName, productListBackendName, StringComparison.InvariantCultureIgnoreCase));

                    if (productList != null)
                    {
                        HashSet<int> tileIds = dataAccess.GetProductListTilesMatchingKeywordText(productList.ID, textToMatch);
                        AddCombinedTileIds(retVal, allTiles, dataAccess.CurrentBrandID, tileIds);
                    }
                }
            }

            // Go thru for non-brand splecific tiles
            foreach (var tile in allTiles)
            {
                if (tile.TileContainsText(textToMatch))
                {
                    retVal.Add(tile.CombinedId);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Converts brand-local tile ids to combined ids and adds them to the set. Ids missing from
        /// the brand's map, and brands with no map, are ignored.
        /// </summary>
        private static void AddCombinedTileIds(HashSet<int> combinedTileIds, MultiBrandProductListTileList allTiles,
            int brandId, IEnumerable<int> brandTileIds)
        {
            if (allTiles.BrandIdToTileIdToCombinedId.TryGetValue(brandId, out var map))
            {
                foreach (var tileId in brandTileIds)
                    if (map.TryGetValue(tileId, out var combinedId))
                        combinedTileIds.Add(combinedId);
            }
        }

        /// <summary>
        /// Intersects every non-null set and skips null sets. It returns null if all sets are null
        /// or the list is empty. Example: [{1,2,3}, null, {2,3,5}] gives {2,3}. The first set is
        /// copied, so the input sets are never modified.
        /// </summary>
        private static HashSet<int> Intersection(List<HashSet<int>> sets)
        {
            HashSet<int> visibleTileIds = null;

            foreach (var set in sets)
            {
                if (set != null)
                {
                    if (visibleTileIds == null)
                    {
                        visibleTileIds = new HashSet<int>(set);
                    }
                    else
                    {
                        visibleTileIds.IntersectWith(set);
                    }
                }
            }

            return visibleTileIds;
        }

        /// <summary>
        /// Gets the windowsets allowed for the selections.  may return null or a collection with zero items if there are no window set
        /// restrictions order on the tile.
        /// </summary>
        /// <param name="selections"></param>
        /// <returns></returns>
        public static Dictionary<int, HashSet<int>> GetAllowedWindowsets(ProductListSelections selections, MultiBrandDataAccess allDataAccess, bool addEmptyListForBrandsWithoutAnyWindowSets)
        {
            // Stays null when there is no selection or no tile, which means no restriction.
            Dictionary<int, HashSet<int>> retVal = null;

            if (selections?.Tile != null)
            {
                retVal = new Dictionary<int, HashSet<int>>();
                foreach (var subTile in selections.Tile.GetMatchingSubTiles(selections.Questions))
                {
                    // Window set ids are unioned per brand across all sub-tiles matching the
                    // current answers. A matching sub-tile with no ids still creates an empty set
                    // for its brand.
                    if (!retVal.TryGetValue(subTile.BrandId, out var hash))
                    {
                        hash = new HashSet<int>();
                        retVal.Add(subTile.BrandId, hash);
                    }

                    foreach (var wsId in subTile.WindowSetIds)
                    {
                        hash.Add(wsId);
                    }
                }

                // When requested, every other brand gets an empty set rather than having no entry.
                if (addEmptyListForBrandsWithoutAnyWindowSets)
                {
                    foreach (int brandId in allDataAccess.ProductSelectionBrands.Select(x => x.CurrentBrandID))
                    {
                        if (!retVal.ContainsKey(brandId))
                        {
                            retVal.Add(brandId, new HashSet<int>());
                        }
                    }
                }
            }

            return retVal;
        }

        #endregion

        #region Used by QandA_Mull

        /// <summary>
        /// If the windowGroup ... or a specific windowset if productSelectionWindowset is not null... has a product list selection, this method
        /// will update the system with the 
        /// </summary>
        /// <param name="windowGroup"></param>
        public static void AfterProductSelection(AWindowGroup windowGroup, AWindowset productSelectionWindowset, bool changeUnit)
        {
            // Runs the after-product-selection update for each window set in the group that has
            // complete selections. When productSelectionWindowset is given, only the window set
            // that is that same object is processed. Q&A update is run first whenever
            // aMullWindowGroups is null at that point.
            foreach (AWindowset windowset in windowGroup.WindowSets)
            {
                if (productSelectionWindowset == null || productSelectionWindowset == windowset)
                {
                    // Only windowsets with selections
                    if (windowset.ProductListSelections != null && !windowset.ProductListSelections.IsMissingRequiredData)
                    {
                        // If we havent run Q&A... run the after product list selection portion of Q&A update the world
                        if (windowGroup.aMullWindowGroups == null)
                        {
                            BusinessLogicQandA.RunUpdateTheWorld(windowGroup);
                        }

                        var fromProductListParams = new FromProductListSelectionsParameters(windowset, changeUnit);
                        windowGroup.LibraryObject.FromProductListSelectionsAfterProductSelection(fromProductListParams);
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Collects product lists across brands, keeping one per backend name compared ignoring
        /// case. The first brand in ProductSelectionBrands order wins.
        /// </summary>
        public static List<ProductListInfo> GetProductLists(MultiBrandDataAccess allDataAccess)
        {
            var retVal = new List<ProductListInfo>();

            foreach (var dataAccess in allDataAccess.ProductSelectionBrands)
            {
                foreach (var record in dataAccess.GetProductLists())
                {
                    if (!retVal.Any(x => string.Equals(x.BackendName, record.BackendName, StringComparison.InvariantCultureIgnoreCase)))
                    {
                        retVal.Add(record);
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Gets the currently selected product list (and question and answers) for the window group
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <returns></returns>
        public static ProductListSelectionParameters GetCurrentSelections(AWindowGroup windowGroup)
        {
            // Returns the first window set's complete selections. If no window set has complete
            // selections, it returns the last incomplete one found. If no window set has
            // selections at all, it returns null.
            ProductListSelectionParameters retVal = null;
            foreach (AWindowset windowSet in windowGroup.WindowSets)
            {
                if (windowSet.ProductListSelections != null)
                {
                    if (!windowSet.ProductListSelections.IsMissingRequiredData)
                        return windowSet.ProductListSelections;
                    else
                        retVal = windowSet.ProductListSelections;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Splits search text into quoted phrases and plain words. Example: "miami deep" lowe's
        /// gives phrases ["miami deep"] and words ["lowe's"]. Blank or null input yields two empty
        /// lists.
        /// </summary>
        public static void GetSearchTerms(string input, out List<string> words, out List<string> phrases)
        {
            words = new List<string>();
            phrases = new List<string>();

            if (string.IsNullOrWhiteSpace(input))
            {
                return;
            }

            // Matches one double-quoted phrase that starts at the beginning or after whitespace
            // and ends at the end or before whitespace. Inside the phrase, a doubled quote stands
            // for a literal quote.
            var re = new Regex(@"(^|\s)(?<quotedPhrase>""([^""]|"""")*"")($|\s)");
            var remainingInput = new System.Text.StringBuilder(input);
            while (true)
            {
                var match = re.Match(remainingInput.ToString());
                if (match == null || !match.Success)
                    break;
                var group = match.Groups["quotedPhrase"];
                // Only the quoted group is removed, with the surrounding whitespace kept, so the
                // next match and the word split still see separators.
                remainingInput.Remove(startIndex: group.Index, length: group.Length);
                var inparen = group.Value.Substring(1, group.Value.Length - 2);
                // The outer quotes are stripped and each doubled quote becomes a single quote.
                inparen = inparen.Replace("\"\"", "\"");
                phrases.Add(inparen);
            }

            // Words split on the space character only, and empty entries from removed phrases are
            // dropped.
            words.AddRange(remainingInput.ToString().Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
        }
    }
}
