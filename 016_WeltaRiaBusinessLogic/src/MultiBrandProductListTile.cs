namespace WeltaRia.BusinessLogic {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using WeltaRia.Data;

    /// <summary>
    /// Groups the tiles that share one CombinedId, one per brand. The first tile added supplies
    /// every shared display property, so the list must never be empty once the constructor returns.
    /// </summary>
    public class MultiBrandProductListTile {
        List<ProductListTile> _tiles;

        public MultiBrandProductListTile(int combinedId, ProductListTile tile, ProductListTileMergeMethods mergeMethod, string brandImagesPath) {
            CombinedId = combinedId;
            _tiles = new List<ProductListTile>(1);
            MergeMethod = mergeMethod;
            // AddBrand must run before anything reads _tiles[0]. Later brands added through
            // AddBrand do not change ImageFullPath.
            AddBrand(tile);

            // Just take the full image path for this brand (not going to combine images)
            if (!string.IsNullOrEmpty(tile.ImageLocation)) {
                // The path is built by plain concatenation with a backslash, so "Images" and
                // "a.png" give "Images\a.png". A null or empty ImageLocation leaves ImageFullPath
                // null, and HasImageFile is then false.
                ImageFullPath = brandImagesPath + '\\' + tile.ImageLocation;
            }
        }

        // This should only be called during the initial construction of a MultiBrandProductListTileList
        public void AddBrand(ProductListTile tile) {
            _tiles.Add(tile);
        }

        /// <summary>
        /// An empty or whitespace search string matches every tile. Otherwise the tile matches when
        /// DisplayName, Header or Description contains the text, ignoring case. Null fields count
        /// as no match.
        /// </summary>
        internal bool TileContainsText(string searchString) {
            if (!string.IsNullOrWhiteSpace(searchString)) {
                if (DisplayName == null || DisplayName.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) < 0) {
                    if (Description == null || Description.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) < 0) {
                        if (Header == null || Header.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) < 0) {
                            return false;
                        }
                    }
                }
            }

            return true;
        }

        public List<ProductListTile> GetMatchingSubTiles(MultiBrandProductListQuestionList questions) {
            // The copy keeps removals from touching _tiles while the loop enumerates _tiles.
            // Removing a tile twice is harmless because List.Remove returns false when the item is
            // absent.
            var subTiles = new List<ProductListTile>(_tiles);   //Make shallow copy of brand tiles which we will eliminate from by marking as "not matched"

            foreach (var question in questions) {
                var selectedAnswers = question.Answers.Where(x => x.IsSelected).ToList();
                // A question with no selected answers does not filter anything. With no selections
                // at all, every brand tile is returned.
                if (selectedAnswers.Count == 0) continue;

                //For each selected answer, mark the subtile as "not matching" if it doesn't contain the answer's MatchingTileId
                foreach (var brandTile in _tiles) {
                    // Selected answers within one question are ORed, and separate questions are
                    // ANDed. A brand tile survives only if at least one selected answer has a
                    // brand entry for that tile's brand that lists the tile's own Id. If the
                    // answer does not exist for that brand, the tile is removed.
                    if (!selectedAnswers.Select(x => x.GetBrandAnswer(brandTile.BrandId)).Any(x => x != null && x.MatchingTileIds.Contains(brandTile.Id))) {
                        subTiles.Remove(brandTile);
                    }
                }
            }

            return subTiles;
        }

        /// <summary>
        /// Returns null when no tile of this brand was added. When a brand appears twice, the first
        /// one added wins.
        /// </summary>
        public ProductListTile GetBrandSubTile(int brandID) {
            return _tiles.FirstOrDefault(x => x.BrandId == brandID);
        }

        public List<int> GetBrandIDs() {
            return _tiles.Select(x => x.BrandId).ToList();
        }

        public int CombinedId { get; private set; }

        // The rest of these properties are fiddled with when there are tiles of the same CombinedId from multiple brands (so some differences may not be readily apparent)

        public string BackendName { get { return _tiles[0].BackendName; } }
        /// <summary>
        /// All shared properties read from the first brand tile added, so the order in which brands
        /// are added decides the displayed text.
        /// </summary>
        public string DisplayName { get { return _tiles[0].DisplayName; } } // The DisplayName is shared by all CombinedId items with a given BackendName
        public string Header { get { return _tiles[0].Header; } }
        public string Description { get { return _tiles[0].Description; } }
        public string InfoLinkURL { get { return _tiles[0].InfoLinkURL; } } // No info text lines since it only shows a yes/no for the button enabled state (not the content of it)
        public string ImageRelativePath { get { return _tiles[0].ImageLocation; } }
        public int ImageBrandId { get { return _tiles[0].BrandId; } }


        public string ImageFullPath { get; private set; }

        public bool HasImageFile { get { return !string.IsNullOrEmpty(ImageFullPath); } }

        public int GeneralDisplayOrder { get { return _tiles[0].GeneralDisplayOrder; } }
        public int ListSpecificDisplayOrder { get { return _tiles[0].ListSpecificDisplayOrder; } }
        public string ConfiguratorImagesRelativePath { get { return _tiles[0].ConfiguratorImagesRelativePath; } }

        public ProductListTileMergeMethods MergeMethod { get; private set; }
    }

    //NOTE ABOUT EQUIVALENCY
    //We consider a question/answer from different brands to be the same if their BackendNames match
    //This code DOES NOT verify that the content is otherwise identical, because of complications in the way the data comes in
    //First, each question/answer must at least be in the intersection of what is needed to draw the correct list for each brand
    //Second, we combine the list of tiles at DisplayTile time, which means the matching tiles are not necessarily exhaustive at SortList time
    //For the same reason, we cannot strictly rely on the tile id to consider two answers equivalent. Different questions and answers may be "in use" in different brands.
    //Since the Tile Id for the same visual tile could be different among brands and we don't know which tiles will be considered for display vs. eliminated by non-existent ("not" in the diagram) answers,
    //  we have to use the BackendName to consider the same question/answer as equivalent (and actually there is nothing in the database to express that at all)


    public class MultiBrandProductListQuestionList : IReadOnlyList<MultiBrandProductListQuestion> {
        List<MultiBrandProductListQuestion> _list;

        public MultiBrandProductListQuestionList() {
            _list = new List<MultiBrandProductListQuestion>();
        }

        public int Count { get { return _list.Count; } }

        // This should only be called during the initial construction of a MultiBrandProductListQuestionList
        public void AddQuestion(MultiBrandProductListQuestion question) {
            _list.Add(question);
        }

        // This should only be called during the initial construction of a MultiBrandProductListQuestionList
        public void AddBrand(IEnumerable<ProductListQuestion> questions, int brandId, string configuratorImagesRelativePath) {
            foreach (var brandQuestion in questions) {
                // This is a linear search per incoming question, so building the list costs
                // questions times existing entries.
                var found = _list.FirstOrDefault(x => { return string.Equals(x.BackendName, brandQuestion.BackendName, StringComparison.InvariantCultureIgnoreCase);});

                if (found == null) {
                    _list.Add(new MultiBrandProductListQuestion(brandQuestion, brandId, configuratorImagesRelativePath));
                } else {
                    // Answers of a matched question are merged by BackendName as well, so answers
                    // missing from earlier brands still get added.
                    found.AddBrand(brandQuestion, brandId, true, configuratorImagesRelativePath);
                }
            }
        }

        // This should only be called after finishing adding ALL the brands in the MultiBrandProductListTileList (in its constructor)
        public void SortAfterAddingBrands() {
            _list.Sort((x, y) => {
                var c = x.DisplayOrder.CompareTo(y.DisplayOrder);
                if (c != 0) return c;

                // Ties on DisplayOrder fall back to DisplayName using a culture-sensitive compare.
                // List.Sort is unstable, so items with equal order and name may swap places.
                return string.Compare(x.DisplayName, y.DisplayName); // Fall back to DisplayName
            });

            foreach (var q in _list) {
                q.Answers.SortAfterAddingBrands();
            }
        }

        public IEnumerator<MultiBrandProductListQuestion> GetEnumerator() {
            return _list.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return _list.GetEnumerator();
        }

        public MultiBrandProductListQuestion this[int index] { get { return _list[index]; } }

        /// <summary>
        /// A non-negative currentBrandId selects single-brand mode. Pairs are skipped when either
        /// the question or the answer does not exist for that brand, and that brand's own
        /// BackendNames are sent. A negative id sends the merged names for every selected answer.
        /// </summary>
        public IReadOnlyList<ProductListSelectedAnswer> GetSelectedQuestionAnswerNames(int currentBrandId) {
            var selectedQuestionAnswerNames = new List<ProductListSelectedAnswer>();

            foreach (var question in this) {
                foreach (var selectedAnswer in question.Answers) {
                    if (selectedAnswer.IsSelected) {
                        if (currentBrandId >= 0) {
                            var bq = question.GetBrandQuestion(currentBrandId);
                            var ba = selectedAnswer.GetBrandAnswer(currentBrandId);

                            if (bq != null && ba != null) {
                                // In Single Brand mode, we send the item for the current brand
                                selectedQuestionAnswerNames.Add(new ProductListSelectedAnswer() { QuestionBackendName = bq.BackendName, AnswerBackendName = ba.BackendName });
                            }
                        } else {
                            // In Multi Brand mode, we send the matching items for all brands (to support the "dimmed" display when the current brand "NOT" the others)
                            selectedQuestionAnswerNames.Add(new ProductListSelectedAnswer() { QuestionBackendName = question.BackendName, AnswerBackendName = selectedAnswer.BackendName });
                        }
                    }
                }
            }

            return selectedQuestionAnswerNames.AsReadOnly();
        }
    }


    /// <summary>
    /// Answers are merged across brands by BackendName, ignoring case. The first brand added
    /// supplies DisplayOrder and display text.
    /// </summary>
    public class MultiBrandProductListAnswerList : IReadOnlyList<MultiBrandProductListAnswer> {
        List<MultiBrandProductListAnswer> _list;

        public MultiBrandProductListAnswerList() {
            _list = new List<MultiBrandProductListAnswer>();
        }

        public int Count { get { return _list.Count; } }

        // This should only be called during the initial construction of a MultiBrandProductListAnswerList (in MultiBrandProductListQuestion constructor)
        public void AddAnswer(MultiBrandProductListAnswer answer) {
            _list.Add(answer);
        }

        // This should only be called during the initial construction of a MultiBrandProductListAnswerList (in MultiBrandProductListQuestion constructor)
        public void AddBrand(IEnumerable<ProductListAnswer> answers, int brandId, string configuratorImagesRelativePath) {
            foreach (var brandAnswer in answers) {
                var found = _list.FirstOrDefault(x => { return string.Equals(x.BackendName, brandAnswer.BackendName, StringComparison.InvariantCultureIgnoreCase); });

                if (found == null) {
                    _list.Add(new MultiBrandProductListAnswer(brandAnswer, brandId, configuratorImagesRelativePath));
                } else {
                    found.AddBrand(brandAnswer, brandId, configuratorImagesRelativePath);
                }
            }
        }

        // This should only be called after finishing adding ALL the brands in the MultiBrandProductListTileList (in its constructor)
        public void SortAfterAddingBrands() {
            _list.Sort((x, y) => {
                var c = x.DisplayOrder.CompareTo(y.DisplayOrder);
                if (c != 0) return c;

                return string.Compare(x.DisplayName, y.DisplayName); // Fall back to DisplayName
            });
        }

        public IEnumerator<MultiBrandProductListAnswer> GetEnumerator() {
            return _list.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return _list.GetEnumerator();
        }

        public MultiBrandProductListAnswer this[int index] { get { return _list[index]; } }
    }


    /// <summary>
    /// _questions and _brandIds are parallel lists, and index i in one always matches index i in
    /// the other. Shared properties need at least one brand added and read entry 0.
    /// </summary>
    public class MultiBrandProductListQuestion {
        List<ProductListQuestion> _questions;
        List<int> _brandIds;
        string _configuratorImagesRelativePath;

        /// <summary>
        /// This constructor leaves _questions empty, so DisplayOrder, BackendName and the other
        /// shared properties throw until AddBrand has run.
        /// </summary>
        public MultiBrandProductListQuestion() {
            Answers = new MultiBrandProductListAnswerList();

            _questions = new List<ProductListQuestion>();
            _brandIds = new List<int>();
        }

        public MultiBrandProductListQuestion(ProductListQuestion question, int brandId, string configuratorImagesRelativePath)
            : this() { // i.e. calls empty constructor first
            AddBrand(question, brandId, true, configuratorImagesRelativePath);
        }

        // This should only be called during the initial construction of a MultiBrandProductListQuestionList
        public void AddBrand(ProductListQuestion question, int brandId, bool includeAnswers, string configuratorImagesRelativePath) {
            // Only the first brand's image path is kept, to stay consistent with the other
            // properties taken from entry 0.
            if (_questions.Count == 0) {
                _configuratorImagesRelativePath = configuratorImagesRelativePath;
            }

            _questions.Add(question);
            _brandIds.Add(brandId);

            if (includeAnswers) {
                Answers.AddBrand(question.Answers, brandId, configuratorImagesRelativePath);
            }
        }

        public ProductListQuestion GetBrandQuestion(int brandId) {
            // IndexOf returns the first match, so if a brand id is added twice, its later entry
            // can never be reached.
            int index = _brandIds.IndexOf(brandId);
            if (index >= 0) {
                return _questions[index];
            }

            return null;
        }

        public MultiBrandProductListAnswerList Answers { get; private set; }



        public int DisplayOrder { get { return _questions[0].DisplayOrder; } }
        public string BackendName { get { return _questions[0].BackendName; } }
        public string DisplayName { get { return _questions[0].DisplayName; } }

        public string InfoLinkURL { get { return _questions[0].InfoLinkURL; } } // No info text lines since it only shows a yes/no for the button enabled state (not the content of it)
        public string ConfiguratorImagesRelativePath { get { return _configuratorImagesRelativePath; } }

        public string HelpText { get { return _questions[0].HelpText; } }
    }


    /// <summary>
    /// Holds one answer per brand, as parallel lists in the same way as
    /// MultiBrandProductListQuestion, plus selection state that the UI changes.
    /// </summary>
    public class MultiBrandProductListAnswer {
        List<ProductListAnswer> _answers;
        List<int> _brandIds;
        string _configuratorImagesRelativePath;

        public MultiBrandProductListAnswer(ProductListAnswer answer, int brandId, string configuratorImagesRelativePath) {
            _answers = new List<ProductListAnswer>();
            _brandIds = new List<int>();

            AddBrand(answer, brandId, configuratorImagesRelativePath);
        }

        // This should only be called during the initial construction of a MultiBrandProductListAnswerList (in MultiBrandProductListQuestion constructor)
        public void AddBrand(ProductListAnswer answer, int brandId, string configuratorImagesRelativePath) {
            if (_answers.Count == 0) {
                _configuratorImagesRelativePath = configuratorImagesRelativePath;
            }
            _answers.Add(answer);
            _brandIds.Add(brandId);
        }

        public ProductListAnswer GetBrandAnswer(int brandId) {
            int index = _brandIds.IndexOf(brandId);
            if (index >= 0) {
                return _answers[index];
            }

            return null;
        }

        public int DisplayOrder { get { return _answers[0].DisplayOrder; } }
        public string BackendName { get { return _answers[0].BackendName; } }
        public string DisplayName { get { return _answers[0].DisplayName; } }

        public string InfoLinkURL { get { return _answers[0].InfoLinkURL; } } // No info text lines since it only shows a yes/no for the button enabled state (not the content of it)
        public string ConfiguratorImagesRelativePath { get { return _configuratorImagesRelativePath; } }

        public string HelpText { get { return _answers[0].HelpText; } }

        public string HelpImage { get { return _answers[0].HelpImage; } }

        //Mutable fields
        public int AssociatedTileCount { get; set; }
        public bool IsSelected { get; set; }
        /// <summary>
        /// This stays null until SetMatchingCombinedTilesIds is called.
        /// </summary>
        public HashSet<int> MatchingCombinedTilesIds { get; private set; }

        /// <summary>
        /// Translates each brand's own tile ids into CombinedIds. Brands or tile ids that are
        /// missing from the lookup are skipped silently. Ids shared between brands collapse into
        /// one entry in the set, so brand A tile 5 and brand B tile 9 both mapping to combined 3
        /// give {3}.
        /// </summary>
        public void SetMatchingCombinedTilesIds(MultiBrandProductListTileList tiles) {
            var set = new HashSet<int>();
            for (int i = 0; i < _brandIds.Count; ++i) {
                IReadOnlyDictionary<int, int> tileIdToCombinedId;
                if (tiles.BrandIdToTileIdToCombinedId.TryGetValue(_brandIds[i], out tileIdToCombinedId)) {
                    foreach (var tileId in _answers[i].MatchingTileIds) {
                        int combinedId;
                        if (tileIdToCombinedId.TryGetValue(tileId, out combinedId)) {
                            set.Add(combinedId);
                        }
                    }
                }
            }
            MatchingCombinedTilesIds = set;
        }
    }
}
