using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Linq;
//Paradigm Section
using WeltaRia.Data;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.Log;
using WeltaRia.Library;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
	/// <summary>
	/// This BusinessLogic class is used for calculating product tree lists/trees
	/// </summary>
	[ExcludeFromCodeCoverage]
	public class ItemBusinessLogic
	{
		#region Class Members//
 
		MultiBrandDataAccess m_dctDataAccess;

		ParadigmPlusAppConfig m_oAppConfig;

		ZALDETIA.ApplicationObject.clsApplicationObject m_CenterpointAppObject;

		WeltaRia.Log.LogUtility m_oDebugLog = null;
		
		bool m_bLogCreationFailed = false;
		#endregion

		#region Constructors

		public ItemBusinessLogic(MultiBrandDataAccess dctDataAccess, ParadigmPlusAppConfig appConfig, clsApplicationObject centerpointAppObject)
		{
			m_dctDataAccess = dctDataAccess;
			m_oAppConfig = appConfig;
			m_CenterpointAppObject = centerpointAppObject;
		}
	
		#endregion

		/// <summary>
		/// This static method generates product tree nodes based on product keys in the given data access object
		/// </summary>
		/// <param name="dataAccess">Data access for product brand</param>
		/// <param name="filters">Stacking rules if applicable.</param>
		/// <param name="loadWindowsetsIntoTree">True if the window sets come back in tree lsit. Also loads the quick codes into the tree at this time</param>
		/// <param name="tokenID">Get the product tree in which this token is active.  if the token is null / not set, use -1</param>
		/// <param name="restrictedWindowsets">Optional parameter to restrict windowsets returned.</param>
		/// <returns>TreeNodeList</returns>
		public static TreeNodeList GetProductTreeFromInclusionFilters(IDataAccess dataAccess, StackingInclusionFilterList filters, bool loadWindowsetsIntoTree, int tokenID, List<int> restrictedWindowsets)
		{
			MIREVELLibrary oMIREVELLibrary = (MIREVELLibrary)dataAccess.GetLibrary();
			TreeNodeList oStartingTreeNodes = dataAccess.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, filters);

			// A second tree is built with pruning and the restricted window sets, and only its IDs
			// are kept. Nodes in the first tree that are missing from it are trimmed.
			if (restrictedWindowsets != null)
			{
				//Get tree nodes without window sets.
				var filteredTree = new List<int>();
				foreach (TreeNode node in dataAccess.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, true, restrictedWindowsets).GetFlatTreeList())
				{
					filteredTree.Add(node.ID);
				}
				//Remove any nodes that did not make it past stacknig rules and restricting window sets.
				TrimTree(oStartingTreeNodes, filteredTree);
			}

			// Only the first filter's ExistingWSID is used; with no filters, -1 is passed to
			// ModifyProductTree.
			int nExistingWSID = -1;
			if (filters != null && filters.Count > 0)
			{
				nExistingWSID = filters[0].ExistingWSID;
			}
			TreeNodeList oModifiedTreeNodes = oMIREVELLibrary.ModifyProductTree(oStartingTreeNodes, nExistingWSID);

			// ModifyProductTree may return null, which means keep the tree that was passed in.
			if (oModifiedTreeNodes != null)
			{
				oStartingTreeNodes = oModifiedTreeNodes;
			}

			return oStartingTreeNodes;
		}

		/// <summary>
		/// Removes nodes whose ID is not in includedTreeIDs, but only once they have no children
		/// left; a parent survives while any descendant was kept. Children are trimmed first so a
		/// parent emptied by the trim can then be removed itself.
		/// </summary>
		internal static void TrimTree(IList tree, IEnumerable<int> includedTreeIDs)
		{
			// Walks backwards so RemoveAt does not shift the indexes still to be visited.
			for (int index = tree.Count - 1; index >= 0; --index)
			{
				var node = (NormalTreeNode)tree[index];

				if (node.Children != null)
				{
					TrimTree(node.Children, includedTreeIDs);
				}
				// includedTreeIDs is searched once per node; pass a HashSet when the list of IDs
				// is large.
				if (!includedTreeIDs.Contains(node.ID))
				{
					if (node.Children == null || node.Children.Count == 0)
					{
						tree.RemoveAt(index);
					}
				}
			}
		}

		/// <summary>
		/// Same as the filtered build, but the tree is built from a lower window set ID. That ID is
		/// also passed on to ModifyProductTree.
		/// </summary>
		public TreeNodeList GetProductTreeInitializeFromLowerWSID(IDataAccess dataAccess, int lowerWSID, 
                                                        bool loadWindowsetsIntoTree, int tokenID)
		{
			MIREVELLibrary oMIREVELLibrary = (MIREVELLibrary)dataAccess.GetLibrary();
			TreeNodeList startingTreeNodeList = dataAccess.BuildProductTreeList(lowerWSID, loadWindowsetsIntoTree, tokenID);
			TreeNodeList modifiedTreeNodes = oMIREVELLibrary.ModifyProductTree(startingTreeNodeList, lowerWSID);

			if (modifiedTreeNodes != null)
			{
				startingTreeNodeList = modifiedTreeNodes;
			}

			return startingTreeNodeList;
		}

		/// <summary>
		/// Gets the product tree for custom mulling.
		/// </summary>
		/// <param name="dataAccess">The data access.</param>
		/// <param name="lowerWSID">The lower WSID.</param>
		/// <param name="loadWindowsetsIntoTree">if set to <c>true</c> [load windowsets into tree].</param>
		/// <param name="location">The CustomLocation.</param>
		/// <param name="opp">if set to <c>true</c> [opp].</param>
		/// <param name="tokenID">The token ID.</param>
		/// <returns></returns>
		public TreeNodeList GetProductTreeForCustomMullingGrid(IDataAccess dataAccess, int lowerWSID,
														bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)
		{
			MIREVELLibrary oMIREVELLibrary = (MIREVELLibrary)dataAccess.GetLibrary();
			TreeNodeList startingTreeNodeList = dataAccess.BuildProductTreeList(lowerWSID, loadWindowsetsIntoTree,
																				location, opp, tokenID);
			TreeNodeList modifiedTreeNodes = oMIREVELLibrary.ModifyProductTree(startingTreeNodeList, lowerWSID);

			if (modifiedTreeNodes != null)
			{
				startingTreeNodeList = modifiedTreeNodes;
			}

			return startingTreeNodeList;
		}

		/// <summary>
		/// This method should add all the brands to the root product tree node to allow for product selection brands (non-nomenclature)
		/// and nomenclature brands
		/// </summary>
		/// <param name="token"></param>
		/// <param name="loadWindowsetsIntoTree"></param>
		/// <param name="pruneTreeNodesWithoutWindowsets"></param>
		/// <param name="useBrandIDAsTreeID"></param>
		/// <param name="permissibleWindowsetsPerBrand">
		/// Windowsets that are allowed for filtering (if required by configuration settings) and for determining the default brand.
		/// WindowSets are allowed if not specified (usually a null parameter)
		/// WindowSets are not allowed if specified as empty.  If there are no windowsets for a brand, an empty HashSet must be specified.
		/// </param>
		/// <param name="enableMyFavorites">
		/// Add the "My Favorites" folder to the product tree
		/// </param>
		/// <param name="ignoreBrandsWithNoPermissibleWindowSets"></param>
		/// <param name="selectedGpsLeafNodeID"></param>
		/// <returns>TreeNodeList</returns>
		public TreeNodeList GetProductTree(string token, bool loadWindowsetsIntoTree, 
			bool pruneTreeNodesWithoutWindowsets, bool useBrandIDAsTreeID, IDictionary<int, HashSet<int>> permissibleWindowsetsPerBrand,
			bool enableMyFavorites, bool ignoreBrandsWithNoPermissibleWindowSets, int selectedGpsLeafNodeID = 0)
		{
			//Nomenclature brands create the first element in the tree (should always return at least one node - the root
			List<Tuple<int, TreeNodeList>> productSelectionTrees = new List<Tuple<int, TreeNodeList>>();
			List<Tuple<int, TreeNodeList>> nomenclatureTrees = new List<Tuple<int, TreeNodeList>>();
            
			bool oneBrandMadeIt = false;
			StringBuilder errors = new StringBuilder();
			
			foreach (IAppDataAccess dataAccess in m_dctDataAccess.ProductSelectionBrands)
			{
				try
				{
					int brandID = dataAccess.CurrentBrandID;

					//Get the permissible window sets
					var windowsets = (HashSet<int>)null;
					// windowsetList stays null when no restriction exists for the brand, and null
					// means all window sets are allowed. An empty list means none are allowed.
					var windowsetList = (List<int>)null;
					if (permissibleWindowsetsPerBrand != null)
					{
						permissibleWindowsetsPerBrand.TryGetValue(brandID, out windowsets);
						if (windowsets != null)
						{
							windowsetList = windowsets.ToList();
							// Non-short-circuit '&' is used, but both operands are plain bools, so
							// the result is the same as '&&'.
							if (windowsetList.Count == 0 & ignoreBrandsWithNoPermissibleWindowSets)
							{
								//There are no qualifying window sets for this brand, so we're going to skip this brand.
								//This will help processing speed and could prevent a brand from being the default.
								continue;
							}
						}
					}

					int tokenID = dataAccess.GetTokenNodeID(token);

					// Pruning of nodes without window sets is never applied to nomenclature
					// brands. Their trees are pruned against the nomenclature root IDs below
					// instead.
					TreeNodeList productTree = dataAccess.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets && !dataAccess.IsNomenclatureBrand, windowsetList);

					// An empty tree is still kept when the brand puts window sets and quick codes
					// at the root.
					bool skipBrand = productTree.Count == 0 && !dataAccess.IsWindowSetsQuickcodesAtRoot();

					//For nomenclature brands, remove root nodes that had their children deleted
					if (!skipBrand && dataAccess.IsNomenclatureBrand)
					{
						var nomenclatureRootNodeIDs = new HashSet<int>(dataAccess.GetEffectiveNomenclatureVersions()
							.Where(x => x.Role == NomenclatureRoles.ProductSelectionNomenclature).Select(x => x.RootNodeID));
						// A false result from the prune means no product selection nomenclature
						// root survived, so the brand is skipped.
						skipBrand = !dataAccess.PruneNomenclatureProductSearchTree(productTree, nomenclatureRootNodeIDs);
					}

					//If the product tree has no product selection elements...
					if (!skipBrand)
					{
						if (dataAccess.IsNomenclatureBrand)
						{
							nomenclatureTrees.Add(new Tuple<int, TreeNodeList>(dataAccess.CurrentBrandID, productTree));
						}
						else
						{
							productSelectionTrees.Add(new Tuple<int, TreeNodeList>(dataAccess.CurrentBrandID, productTree));
						}
					}

					//The only case where there are no products selections is when a nomenclature brand is the only one that works
					//Even in that case we don't exit this foreach loop, since we do like to add it to the error string.
					oneBrandMadeIt = true;
				}
				catch (Exception ex)
				{
					CreateLogger();
					if(m_oDebugLog != null)
					{
						m_oDebugLog.PostMessage("Current brand is " + dataAccess.CurrentBrandID.ToString());
						m_oDebugLog.PostMessage(ex);
					}
					// Errors are gathered per brand so that one failing brand does not stop the
					// others from loading.
					errors.AppendLine(string.Format("Brand {0}: ", dataAccess.CurrentBrandID.ToString()) + ConfiguratorUtilities.FindMessageIgnoringTargetInvocations(ex));
				}
			}

			// If at least one brand succeeded, the collected errors are dropped and never reach
			// the caller.
			if(!oneBrandMadeIt && errors.Length > 0)
			{
				throw new Exception("The following errors have occurred: " + System.Environment.NewLine + errors.ToString());
			}

			//Should add a nomencalture brand too.  That might be the only one in the list.
			bool usingBrandTreeNodes = false;

			if (m_oAppConfig.EachBrandUsesSeparateNodeInProductTree)
			{
				//If there are brands that have nomenclature, we always add the brand nodes.
				//If we aren't adding the brand nodes because there is only 1 brand, the opening screen in legacy apps will appear
				//empty before clicking Select a Brand.This is still the same in this case, and it's expected.
				//  If we don't always add the brand nodes in the case of non-nomenclature window sets only, legacy apps will not show
				//  product categories properly.  Right click (choose brand) in Quick will show the brand node and properly display the product categories.
				//  The opening screen in modern apps will be the brand selection screen including brands in this case.
				usingBrandTreeNodes = (nomenclatureTrees.Count != 0 || productSelectionTrees.Count > 1 || m_oAppConfig.UseRetailProductCategory);
			}
			
			// Trees are only filtered here when they are merged without brand nodes. With brand
			// nodes, nomenclature brands are filtered later in BuildNomenclatureTree.
			bool pruneTrees = !usingBrandTreeNodes;
			if (pruneTrees)
			{
				for (int i = 0; i < productSelectionTrees.Count; i++)
				{
					var productSelectionTreePlusBrandID = productSelectionTrees[i];
					var productSelectionTree = FilterProductTree(productSelectionTreePlusBrandID.Item2.ToArrayList(), productSelectionTreePlusBrandID.Item1);

					productSelectionTrees[i] = new Tuple<int,TreeNodeList>(productSelectionTreePlusBrandID.Item1, productSelectionTree);
				}
			}

			//No matter how we did the multiple brands, we need to duplicate the single product selection brand nodes.
			TreeNodeList gpsSameAsBrandTreeNodes = null;
			// Clones are taken after filtering, so the GPS copies match what is displayed. The
			// clones keep guided selection from changing the main tree nodes.
			if (nomenclatureTrees.Count > 0 && m_oAppConfig.EnableGuidedProductSelection)
			{
				gpsSameAsBrandTreeNodes = new TreeNodeList(productSelectionTrees.Count);

				foreach (var productSelectionTreePlusBrandID in productSelectionTrees)
				{
					//Need to clone the product selection trees into an array list to use a separate tree for guided product selection
					TreeNodeList oProductChildren = new TreeNodeList(productSelectionTreePlusBrandID.Item2.Count);

					foreach (NormalTreeNode node in productSelectionTreePlusBrandID.Item2)
					{
						// The clone is needed because CreateBrandTreeNode resets Parent on the
						// children it receives. Without it, the same nodes would be shared between
						// two brand nodes.
						oProductChildren.Add((TreeNode)node.Clone());
					}

					var brandNode = (CreateBrandTreeNode(productSelectionTreePlusBrandID.Item1, GetBrandDisplayName(productSelectionTreePlusBrandID.Item1), oProductChildren, useBrandIDAsTreeID));
					if (pruneTrees)
					{
						// Marks the clone as already filtered, so it is not filtered a second
						// time.
						brandNode.HasBeenFiltered = true;
					}

					gpsSameAsBrandTreeNodes.Add(brandNode);
				}
			}

			TreeNodeList treeNodes = new TreeNodeList();

			if (usingBrandTreeNodes)
			{
				//We know there is at least one nomenclature brand, or we wouldn't be using the brand tree nodes.
				//Add a brand tree node for each product selection brand
				foreach (var productSelectionTreePlusBrandID in productSelectionTrees)
				{
					NormalTreeNode brandNode = CreateBrandTreeNode(productSelectionTreePlusBrandID.Item1, GetBrandDisplayName(productSelectionTreePlusBrandID.Item1), productSelectionTreePlusBrandID.Item2, useBrandIDAsTreeID);
					treeNodes.Add(brandNode);
				}
			}
			else
			{
				//We checked before that every brand has at least some entries in the tree, so we can merge them all
				//in the case we aren't using brand tree nodes.
				foreach (var productSelectionTreePlusBrandID in productSelectionTrees)
				{
					// Merging drops the brand grouping, so nodes from different brands sit side by
					// side at the root.
					treeNodes.Merge(productSelectionTreePlusBrandID.Item2);
				}
			}

			//Nomenclature brands need to be handled after all the other product selection brands, since we don't know what nomenclatures are
			//at the root, we don't know if we need to display brand nodes until we check the first brand.
			if (nomenclatureTrees.Count > 0)
			{
				// treeNodes is passed by ref because it may be replaced by a new root list. That
				// list holds nomenclature brands, GPS roots and a Select A Brand node.
				BuildNomenclatureTree(ref treeNodes, m_oAppConfig.EnableGuidedProductSelection, selectedGpsLeafNodeID, nomenclatureTrees, gpsSameAsBrandTreeNodes, useBrandIDAsTreeID);
			}

			//Nomenclature brands might not be active if a non-nomenclature brand is the root, but we still need to make the category tree.
			if(m_oAppConfig.UseRetailProductCategory && m_oAppConfig.EachBrandUsesSeparateNodeInProductTree)
			{
				// Runs after the nomenclature step so that it can find the
				// ProductCategorySelectionTab node created there.
				BuildRetailProductCategoriesTree(treeNodes);
			}
			if (enableMyFavorites && m_CenterpointAppObject != null )
			{
				BuildFavorites(treeNodes);
			}

	        return treeNodes;
		}

		/// <summary>
		/// Builds the root list for nomenclature brands. Each brand is filtered, and its GPS
		/// nomenclature roots are lifted out to the top level. The existing treeNodes end up under
		/// a Select A Brand node.
		/// </summary>
		private void BuildNomenclatureTree(ref TreeNodeList treeNodes, bool isGPSEnabled, int selectedGpsLeafNodeID, List<Tuple<int, TreeNodeList>> nomenclatureBrands, TreeNodeList productBrandNodeClones, bool useBrandIDAsTreeID)
		{
			//Usually an empty tree.  It does not inherit the life of the normal treeNodes.
			TreeNodeList randomTreeOrderNomenclatureRoots = new TreeNodeList();

			//Holds onto Roots that are NOT nomenclature for when the product selecion tree is a brand.
			TreeNodeList randomTreeOrderNonNomenclatureRoots = new TreeNodeList();

			foreach(var nomenclatureBrandPlusBrandID in nomenclatureBrands)
			{
				NormalTreeNode brandNode = CreateBrandTreeNode(nomenclatureBrandPlusBrandID.Item1, GetBrandDisplayName(nomenclatureBrandPlusBrandID.Item1), nomenclatureBrandPlusBrandID.Item2, useBrandIDAsTreeID);

				// All is indexed by brand ID and throws if the brand has no data access.
				IAppDataAccess dataAccessToFilter = m_dctDataAccess.All[nomenclatureBrandPlusBrandID.Item1];

				TreeNodeList filteredTreeNodes = FilterProductTree(brandNode.Children, dataAccessToFilter);

				brandNode.Children.Clear();
				brandNode.Children.AddRange(filteredTreeNodes);
				brandNode.HasBeenFiltered = true;

				List<NomenclatureVersion> allVersions = dataAccessToFilter.GetEffectiveNomenclatureVersions();

				//Take all the nomenclature roots out of the brand and move them to the random order list if they are for GPS
				//Get rid of the nomenclature roots used for other things
				for (int j = brandNode.Children.Count - 1; j >= 0; j--)
				{
					if (brandNode.Children[j] is NormalTreeNode oRootNode)
					{
						NomenclatureVersion matchingNomenclatureVersion;

						if ((matchingNomenclatureVersion = allVersions.FirstOrDefault(
							x => x.RootNodeID == oRootNode.ID && x.Role == NomenclatureRoles.ProductSelectionNomenclature)) != null)
						{
							//For now, assume that the root will only have a single subtree of children.  GPS does not do anything with its configuration
							//to change what the test is looking at for filtering.
							//This way, as long as at least one mapping ties a leaf to an answer in the config, the guided product selection will have something to go to.
							//If there is more than one tree worth of nodes at the root of a nomenclature brand, change the code below to loop through those children and
							//call the recursive logic and create two sibling trees.
							if (isGPSEnabled && DoesMappingExistToGpsNomenclature(matchingNomenclatureVersion))
							{
								var gpsRootNodeData = new GpsRootNodeData();
								
								gpsRootNodeData.Version = matchingNomenclatureVersion;
								gpsRootNodeData.BrandProductTrees = productBrandNodeClones;
								// The GpsRootNodeData tag is how IsSelectedAnswerGPS later
								// recognises this node as a GPS root.
								oRootNode.Tag = gpsRootNodeData;

								//Only need to call this if there is a selected product leaf
								if (selectedGpsLeafNodeID > 0 && oRootNode.FindTreeNodeByID(selectedGpsLeafNodeID) != null)
								{
									MakeGuidedProductSelectionNodesForTree(m_dctDataAccess, oRootNode, matchingNomenclatureVersion, gpsRootNodeData.BrandProductTrees);
									gpsRootNodeData.MappingsHaveBeenCreated = true;
								}

								//Always move to the other list if the version is for guided product selection.
								//The returned one might not even contain any product nodes, but that is OK since that is the check done later.
								randomTreeOrderNomenclatureRoots.Insert(0, oRootNode);
							}

							// Parent is cleared because the node leaves the brand, either moved to
							// the top level or dropped.
							oRootNode.Parent = null;
							brandNode.Children.RemoveAt(j); //Get rid of the roots that were moved from the nomenclature selection tree and the ones that were not moved
						}
					}
				}

				//Add it, default or not
				if (brandNode.Children.Count != 0) //If nomenclature has no active entries.
				{
					randomTreeOrderNonNomenclatureRoots.Add(brandNode);
				}
			}


			//The only case where we don't add the nomenclature pieces at all is if the product selection brand is still the only node in the product tree after all the
			//nomenclature filtering
			if (randomTreeOrderNonNomenclatureRoots.Count != 0 || randomTreeOrderNomenclatureRoots.Count != 0)
			{
				TreeNodeList brandPlusNomenclatureNodes = new TreeNodeList();

				//The brand nodes come first, followed by the nomenclature roots
				brandPlusNomenclatureNodes.AddRange(randomTreeOrderNonNomenclatureRoots);
				brandPlusNomenclatureNodes.AddRange(randomTreeOrderNomenclatureRoots);

				//Adding the Select A Brand Node.  No matter it is moved to the end of the list in GetTree if EachBrandUsesSeparateNodeInProductTree is not true.
				//Go ahead and add it all the time.
				brandPlusNomenclatureNodes.Add(CreateSelectBrandsTreeNode(treeNodes));

				treeNodes = brandPlusNomenclatureNodes;
			}
		}

        /// <summary>
        /// Regroups brand trees under retail product category nodes, then replaces either the
        /// category tab's children or the whole root list with them.
        /// </summary>
        private void BuildRetailProductCategoriesTree(TreeNodeList treeNodes)
        {
            string lastUsedProductCategoryID = null;
            TreeNodeList retailProductCategoryNodes = new TreeNodeList();

            var productCategorySelectionTab = (NormalTreeNode)treeNodes.FirstOrDefault(x => x.NodeType == TreeNodeType.ProductCategorySelectionTab);
            // Without a category tab, the brand nodes are taken from the root list itself.
            ArrayList productTree = productCategorySelectionTab == null ? treeNodes.ToArrayList() : productCategorySelectionTab.Children;

            foreach (var dataAccess in m_dctDataAccess.ProductSelectionBrands)
            {
                //Retail Product Cateogry not supported when nomenclature brands are active
                if (!dataAccess.IsNomenclatureBrand)
                {
                    int brandId = dataAccess.CurrentBrandID;

                    //if we haven't loaded the categories yet, load them now.
                    if (retailProductCategoryNodes.Count == 0)
                    {
                        retailProductCategoryNodes = dataAccess.GetProductCategoryNodes();
                    }

                    //Get the Category ID
                    lastUsedProductCategoryID = dataAccess.LoadConfiguratorSettingsValue("RetailProductCategory");

                    if (lastUsedProductCategoryID != null)
                    {
                        foreach (NormalTreeNode category in productTree)
                        {
                            if (category.BrandID != brandId)
                            {
                                continue;
                            }
                            foreach (NormalTreeNode categoryTreeNode in retailProductCategoryNodes)
                            {
                                // Convert.ToInt32 throws if the stored setting is not numeric.
                                if (categoryTreeNode.ID == Convert.ToInt32(lastUsedProductCategoryID))
                                {
                                    if (categoryTreeNode.Children == null)
                                    {
                                        categoryTreeNode.Children = new ArrayList();
                                    }
                                    categoryTreeNode.Children.Add(category);
                                    // Parent is re-set for every child on each add. Only the node
                                    // just added needs it, but re-setting the others does no harm.
                                    for (int i = 0; i < categoryTreeNode.Children.Count; i++)
                                    {
                                        ((NormalTreeNode)categoryTreeNode.Children[i]).Parent = categoryTreeNode;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        Dictionary<int, List<RetailProductCategoryMapping>> oMappings = dataAccess.GetRetailProductCategoryMappings();
 
                        foreach (NormalTreeNode retailProductCategoryNode in retailProductCategoryNodes.Where(
                            x => oMappings.ContainsKey(x.ID)))
                        {
                            NormalTreeNode brandNode = null;
                            // Only the first root node with this brand ID is used for mapping.
                            foreach (NormalTreeNode category in productTree)
                            {
                                if (category.BrandID == brandId)
                                {
                                    brandNode = category;
                                    break;
                                }
                            }
                            
                            if (brandNode != null)
                            {
                                var treeNodeIDs = new HashSet<int>(oMappings[retailProductCategoryNode.ID].Select(x => x.TreeID));
                                // Clone keeps only the branches whose IDs are in the mapping. A
                                // mapping TreeID of 0 keeps the brand node even when no children
                                // are left.
                                var filteredBrand = brandNode.Clone(treeNodeIDs);
                                if ((filteredBrand.Children != null && filteredBrand.Children.Count > 0) || treeNodeIDs.Contains(0))
                                {
                                    if (retailProductCategoryNode.Children == null)
                                    {
                                        retailProductCategoryNode.Children = new ArrayList();
                                    }

                                    retailProductCategoryNode.Children.Add(filteredBrand);
                                    filteredBrand.Parent = retailProductCategoryNode;
                                }
                            }
                        }
                    }
                }
            }

            //We do the loop again because we can't remove the matching because we only filter
            //by Tree Node ID.  This means that a brand that doesn't have these C/T Windowsets in this
            //Q/O Tree will have brand nodes out there with no children in this product category.
            for (int i = retailProductCategoryNodes.Count - 1; i >= 0; i--)
            {
                if (((NormalTreeNode)retailProductCategoryNodes[i]).Children == null)
                {
                    retailProductCategoryNodes.RemoveAt(i);
                }
                else if (((NormalTreeNode)retailProductCategoryNodes[i]).Children.Count == 0)
                {
                    retailProductCategoryNodes.RemoveAt(i);
                }
            }

            //Only change the nodes if there are product category nodes to load.
            if (retailProductCategoryNodes.Count != 0)
            {
                if(productCategorySelectionTab != null)
                {
                    foreach (NormalTreeNode rootNode in treeNodes)
                    {
                        if (rootNode.NodeType == TreeNodeType.ProductCategorySelectionTab)
                        {
                            rootNode.Children = new ArrayList(retailProductCategoryNodes);
                            for (int i = 0; i < rootNode.Children.Count; i++)
                            {
                                ((NormalTreeNode)rootNode.Children[i]).Parent = rootNode;
                            }
                            // Returns after the first tab. Only one ProductCategorySelectionTab is
                            // expected at the root.
                            return;
                        }
                    }
                }
                else
                {
                    treeNodes.Clear();
                    treeNodes.AddRange(retailProductCategoryNodes);
                }
            }
        }

        private void BuildFavorites(TreeNodeList treeNodes)
        {
            NormalTreeNode myFavoritesNode = new NormalTreeNode();
            // The ID is based on the current root count, which is not unique against real tree
            // IDs. Nodes are told apart by NodeType MyFavorites.
            myFavoritesNode.ID = treeNodes.Count +1;
            myFavoritesNode.DisplayName = m_CenterpointAppObject.AppConfig.MyFavoritesName;
            myFavoritesNode.QuestionName = myFavoritesNode.DisplayName;
            myFavoritesNode.NodeType = TreeNodeType.MyFavorites;
            myFavoritesNode.ImageRelativePath = m_CenterpointAppObject.AppConfig.MyFavoritesFolderIcon;
            // Favourites belong to the first product selection brand.
            myFavoritesNode.BrandID = m_dctDataAccess.FirstProductSelectionBrandID;

            treeNodes.Add(myFavoritesNode);
        }

        /// <summary>
        /// Filters a ProductTree so that it doesn't have any nodes without a child window set.
        /// </summary>
        /// <param name="treeNodes"></param>
        /// <param name="brandID"></param>
        /// <returns></returns>
        public TreeNodeList FilterProductTree(ArrayList treeNodes, int brandID)
        {
            // Throws KeyNotFoundException if brandID has no data access in All.
            return FilterProductTree(treeNodes, m_dctDataAccess.All[brandID]);
        }

        /// <summary>
        /// Filters a ProductTree so that it doesn't have any nodes without a child window set.
        /// </summary>
        /// <param name="treeNodes"></param>
        /// <param name="dataAccess"></param>
        /// <returns></returns>
        public static TreeNodeList FilterProductTree(ArrayList treeNodes, IDataAccess dataAccess)
        {
            MIREVELLibrary oMIREVELLibrary = (MIREVELLibrary)dataAccess.GetLibrary();
            TreeNodeList oStartingTreeNodes = new TreeNodeList();

            // Every element must be a NormalTreeNode, or the cast in foreach throws.
            foreach(NormalTreeNode node in treeNodes)
            {
                oStartingTreeNodes.Add(node);
            }

            // An existing window set ID of -1 means the tree is modified without a neighbouring
            // window set.
            TreeNodeList oModifiedTreeNodes = oMIREVELLibrary.ModifyProductTree(oStartingTreeNodes, -1);

            if (oModifiedTreeNodes != null)
            {
                oStartingTreeNodes = oModifiedTreeNodes;
            }

            return oStartingTreeNodes;
        }

		#region Question and Answer Fetching

		/// <summary>
		/// Uses a LambdaIntType for selection Type 
		/// </summary>
		/// <returns>The new question object returned via SelectProAppAnswerReturn.NewQuestion.</returns>
		public static SelectProductSelectionAnswerReturn SelectProductSelectionAnswer(SelectProductSelectionAnswerParams paramInfo, AnsweredBy answeredBy)
		{
			// Handles one answer in the product selection section. Questions after the answered
			// one are removed and the next question is built. The method then recurses to
			// auto-advance, or to replay earlier answers.
			SelectProductSelectionAnswerReturn returnInformation = new SelectProductSelectionAnswerReturn();
			bool selectByTreeNode = false;
			bool selectByProductTreeImage = false;
			bool selectLayoutQuestion = paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.LayoutQuestion 
                                        || paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.StackingType 
                                        || paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.CenterStacked;
            bool selectApplyLineDefault = paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.ApplyLineDefaults;
			WeltaRia.Data.WindowSetImages selectedProductImage = null;
			// Layout, stacking and center stacked questions may be answered with no tag and no
			// text, so they are never treated as a null answer.
			bool nullAnswerSelected = paramInfo.SelectedAnswerTag == null && paramInfo.SelectedAnswerText == null && !selectLayoutQuestion;
			//Clear cache if previous answer is same but selection is different.
			paramInfo.CurrentQuestionInfo.CachedAnswers = null;
			paramInfo.CurrentQuestionInfo.CachedSelectedAnswer = null;

			//The process for setting answer
			if (paramInfo.SelectedAnswerTag != null)
			{
				if (paramInfo.SelectedAnswerTag.TreeNode != null)
				{
					selectByTreeNode = true;
				}
				else
				{
					if (paramInfo.SelectedAnswerTag.ProductTreeImageKind.HasValue && paramInfo.SelectedAnswerTag.ProductTreeImageKind.Value == ProductTreeImageType.ProductImage)
					{
						selectByProductTreeImage = true;
					}
				}

				paramInfo.CurrentQuestionInfo.AnswerBrandID = paramInfo.SelectedAnswerTag.BrandID;
				paramInfo.CurrentQuestionInfo.AnswerIntID = paramInfo.SelectedAnswerTag.IntID;
				paramInfo.CurrentQuestionInfo.AnswerTreeNode = paramInfo.SelectedAnswerTag.TreeNode;
			}
            
			// In DEC and nomenclature selection, a change workflow marks the group as changing its
			// unit.
			if (paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC || paramInfo.ConfiguratorState == CurrentConfiguratorState.NomenclatureSelection)
			{
				if (paramInfo.ProductSelectionIsForChangeWorkflow)
				{
					paramInfo.WindowGroup.ChangingUnit = true;
				}
			}


			//If we are restoring questions that were removed on a previous pass, we need to restore them. Create a new stack to keep track of the questions we remove on this go through the function
			bool saveRemovedQuestions = false;
			// The restore stack is created only on the outermost call. Recursive calls share the
			// same stack through the copied params.
			if (paramInfo.RestoreProductSelectionAnswers == true && paramInfo.PreviouslySelectedQuestions == null)
			{
				if (paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC || paramInfo.ConfiguratorState == CurrentConfiguratorState.NomenclatureSelection)
				{
					paramInfo.PreviouslySelectedQuestions = new Stack<QuestionInformation>();
					saveRemovedQuestions = true;
				}
				else
				{
					// Outside DEC and nomenclature selection, restoring is turned off for this
					// call and every recursion from it.
					paramInfo.RestoreProductSelectionAnswers = false;
				}
			}

			// Remove questions that come after the question being answered. Add questions back.
			while (paramInfo.ProductSelectionSection.SubQuestions.Count > paramInfo.CurrentQuestionIndex + 1)
			{
				if (saveRemovedQuestions)
				{
					paramInfo.PreviouslySelectedQuestions.Push(paramInfo.ProductSelectionSection.SubQuestions[paramInfo.ProductSelectionSection.SubQuestions.Count - 1]);    // If we are restoring final answers, put the question in a stack to be added back in after we have new questions generated
				}
				paramInfo.ProductSelectionSection.SubQuestions.RemoveAt(paramInfo.ProductSelectionSection.SubQuestions.Count - 1);
			}

			if (selectByTreeNode)
			{
				paramInfo.CurrentQuestionInfo.AnswerText = paramInfo.SelectedAnswerTag.TreeNode.DisplayName;
				ResetProductSelectionQuestionStopType(paramInfo.CurrentQuestionInfo);

				//Add New Question
				returnInformation.NewQuestion = BusinessLogicQandA.AddProductSelectionQuestion(paramInfo.SelectedAnswerTag.TreeNode, paramInfo.CurrentProductTree.ProductTree, false, paramInfo.AllDataAccess, paramInfo.ConfiguratorAppConfig);
                returnInformation.ProductSelectionWindowset = null;
				// The new question takes the node's UniqueID, which lets it be matched again after
				// the tree is rebuilt.
				returnInformation.NewQuestion.UniqueIdentifier = paramInfo.SelectedAnswerTag.TreeNode.UniqueID;
				ResetProductSelectionQuestionStopType(returnInformation.NewQuestion);
				paramInfo.ProductSelectionSection.SubQuestions.Add(returnInformation.NewQuestion);
				returnInformation.NewQuestionIndex = paramInfo.ProductSelectionSection.SubQuestions.Count - 1;
				// this is being called when the configurator is validating the configuration.
				if ((paramInfo.ConfiguratorState == CurrentConfiguratorState.NormalOperation || paramInfo.ConfiguratorState == CurrentConfiguratorState.SelectPart)
					&& paramInfo.PartDataParams != null && paramInfo.PartDataParams.CanAddParts
					&& returnInformation.NewQuestion.TreeNode != null && returnInformation.NewQuestion.PartsTreeNodeAnswers == null)
				{
					SetPartDataForQuestion(returnInformation.NewQuestion, paramInfo.PartDataParams.PartsDataAccess, paramInfo.PartDataParams.AllPartTreeNodesByAdditionalDatabaseID);

				}
			}
			else if (selectByProductTreeImage)
			{
				selectedProductImage = (WeltaRia.Data.WindowSetImages)paramInfo.SelectedAnswerTag.ProductTreeImage;
				paramInfo.CurrentQuestionInfo.AnswerText = selectedProductImage.DisplayName;
				ResetProductSelectionQuestionStopType(paramInfo.CurrentQuestionInfo);

				returnInformation.ProductSelectionWindowset 
                    = paramInfo.AddFormBusinessLogicObject.RetrieveChosenWindowsetObject(selectedProductImage, paramInfo.WindowGroup, paramInfo.GatherWindowSetIDOnly, ShouldFilterByNeighboringWindowset(paramInfo));

				//Pass product list selections
				if (paramInfo.ProductListSelections != null && paramInfo.ConfiguratorState != CurrentConfiguratorState.ProductSelectionForMulledUnit)
				{
					// Assumes RetrieveChosenWindowsetObject returned a window set. A null result
					// throws here.
					var selectedProductLists = paramInfo.ProductListSelections.GetSelectionParameters(returnInformation.ProductSelectionWindowset.DataAccess.CurrentBrandID);
					if (!selectedProductLists.IsMissingRequiredData)
					{
						returnInformation.ProductSelectionWindowset.ProductListSelections = selectedProductLists;
						// fromPrevious is only true in ProductSelectionForChange or DEC.
						bool fromPrevious = paramInfo.ConfiguratorState == CurrentConfiguratorState.ProductSelectionForChange || paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC;
						returnInformation.ProductSelectionWindowset.LibraryObject.FromProductListSelectionsBeforeLayoutQuestions(new FromProductListSelectionsParameters(returnInformation.ProductSelectionWindowset, fromPrevious));
					}
				}

				//Proces before layout questions from takeoff data 
				var appliedNumberWide = false;	//Used for From Takeoff and From XML logic to determine if the width was updated from ApplyBeforeLayoutQuestion
				// Takeoff data is not applied in DEC or nomenclature selection.
				if (paramInfo.ConfiguratorState != CurrentConfiguratorState.DEC 
					&& paramInfo.ConfiguratorState != CurrentConfiguratorState.NomenclatureSelection 
					&& paramInfo.TakeoffData != null && paramInfo.TakeoffData.Count > 0 
					&& returnInformation.ProductSelectionWindowset != null)
				{
					var takeOffParams = new FromTakeoffBeforeLayoutQuestionsParameters();
					takeOffParams.WindowSet = returnInformation.ProductSelectionWindowset;
					takeOffParams.TakeoffData = paramInfo.TakeoffData;
					returnInformation.ProductSelectionWindowset.LibraryObject.FromTakeoffBeforeLayoutQuestions(takeOffParams);
					appliedNumberWide = takeOffParams.AppliedNumberWide;
				}

                //Process after layout questions per the configurator settings to processing the layout questions
                //based on the search assessment.  This can eliminate window sets where the search assessment does not fit.
				Question knownLayoutQuestionBeingSelected = null;
				var restored = false;
				if (paramInfo.AssessmentWindowGroup != null)
				{
					Dictionary<Guid, HashSet<Guid>> additionalAnswerIDsBeforeAnswerValidation = null;
					//Apply the after layout questions.  If this turns out to be more than one question is answered,
					//Then we should change it to not send the backend name for the first question.
					paramInfo.LayoutQuestionsBusinessLogic.ApplyRequiredAnswersForSearchResult(paramInfo.AssessmentWindowGroup, returnInformation.ProductSelectionWindowset, ref additionalAnswerIDsBeforeAnswerValidation, NomenclatureRoles.ProductSearchNomenclature);

                    //Make sure we should display the first question.
                    BusinessLogicLayoutQuestions.LayoutQuestionsNeedInput(returnInformation.ProductSelectionWindowset, out knownLayoutQuestionBeingSelected, additionalAnswerIDsBeforeAnswerValidation);
					// No layout question left to ask after the search assessment answers counts as
					// restored. No next question is then offered.
					restored = knownLayoutQuestionBeingSelected == null;
				}

				if (!restored)
				{

					// preserve layout question answers from the previously selected window set when change back to catalog product
					if ((paramInfo.ConfiguratorState == CurrentConfiguratorState.ProductSelectionForChange || paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC) && paramInfo.SelectedWindowset != null && paramInfo.ProductSelectionIsForChangeWorkflow && paramInfo.WindowGroup.WindowSets.Count == 1 && !paramInfo.ChangeWorkflowIsForClearAnswers &&
						paramInfo.SelectedWindowset.DataAccess.CurrentBrandID == returnInformation.ProductSelectionWindowset.DataAccess.CurrentBrandID)
					{
						restored = SyncLayoutQuestions(paramInfo.SelectedWindowset, returnInformation.ProductSelectionWindowset);
						paramInfo.RestoreProductSelectionAnswers = false;
					}
				}

				if (!ShouldOmitAllLayoutQuestions(paramInfo))
				{
					if (ShouldUseStackingTypeQuestion(paramInfo))
					{
						PerformSideBySideInitialLogic(paramInfo, returnInformation.ProductSelectionWindowset);
					}

					returnInformation.NewQuestion = RefreshLayoutQuestions(paramInfo, returnInformation.ProductSelectionWindowset, appliedNumberWide, paramInfo.CurrentQuestionInfo, knownLayoutQuestionBeingSelected);
				}

				// When restored, NewQuestion is set to null, and the apply defaults question is
				// not added.
				if (returnInformation.NewQuestion != null && !restored)
				{
					returnInformation.NewQuestionIndex = paramInfo.ProductSelectionSection.SubQuestions.IndexOf(returnInformation.NewQuestion);
				}
				else if(!restored)
				{
					//Only add the Apply Defaults Question after a window set is selected and there are no other questions to be answered.
					ProcessApplyDefaultsQuestion(paramInfo, returnInformation);
				}
				else
				{
					returnInformation.NewQuestionIndex = -1;
					returnInformation.NewQuestion = null;
				}
			}
			else if (selectLayoutQuestion)
			{
				Question layoutQuestion = paramInfo.CurrentQuestionInfo.Question;
				returnInformation.ProductSelectionWindowset = paramInfo.ProductSelectionWindowset;
				if (paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC)
				{
					// In DEC, the window set is fetched again from the selected window set's WSID,
					// and matching old answers are copied onto the new one.
					returnInformation.ProductSelectionWindowset = paramInfo.AddFormBusinessLogicObject.RetrieveChosenWindowsetObject(paramInfo.SelectedWindowset.WSID, paramInfo.WindowGroup.DataAccess.CurrentBrandID, paramInfo.WindowGroup, false, ShouldFilterByNeighboringWindowset(paramInfo));
                    //Add the ProductList Logic
					if (paramInfo.UsingProductList && paramInfo.ProductListSelections != null)
					{
						var selectedProductLists = paramInfo.ProductListSelections.GetSelectionParameters(returnInformation.ProductSelectionWindowset.DataAccess.CurrentBrandID);
						if (!selectedProductLists.IsMissingRequiredData)
						{
							returnInformation.ProductSelectionWindowset.ProductListSelections = selectedProductLists;
							bool fromPrevious = paramInfo.ConfiguratorState == CurrentConfiguratorState.ProductSelectionForChange || paramInfo.ConfiguratorState == CurrentConfiguratorState.DEC;
							returnInformation.ProductSelectionWindowset.LibraryObject.FromProductListSelectionsBeforeLayoutQuestions(new FromProductListSelectionsParameters(returnInformation.ProductSelectionWindowset, fromPrevious));
						}
					}
					var matchingLayoutQuestionFound = false;
					foreach (Question oldWindowsetLayoutQuestion in paramInfo.SelectedWindowset.LayoutQuestions)
					{
						// When the number wide question is omitted, the old window width answer is
						// not copied across.
						if (!ShouldOmitNumberWide(paramInfo) || oldWindowsetLayoutQuestion.LayoutQuestionType != LayoutQuestionTypes.WindowWidthDecimal)
						{

							foreach (Question changingWindowsetLayoutQuestion in returnInformation.ProductSelectionWindowset.LayoutQuestions)
							{
								// Questions are matched by backend name and question type. Only
								// the first match on the new window set receives the old answer.
								if (oldWindowsetLayoutQuestion.BackendName == changingWindowsetLayoutQuestion.BackendName && oldWindowsetLayoutQuestion.QuestionType == changingWindowsetLayoutQuestion.QuestionType)
								{
	                                // If the question being answered was one that got copied, the
	                                // answer below goes to the new window set's question.
	                                if (!matchingLayoutQuestionFound && oldWindowsetLayoutQuestion == layoutQuestion)
	                                {
	                                    matchingLayoutQuestionFound = true;
	                                    layoutQuestion = changingWindowsetLayoutQuestion;
									}
									switch (oldWindowsetLayoutQuestion.QuestionType)
									{
										case QuestionTypes.Float:
											paramInfo.LayoutQuestionsBusinessLogic.SetAnswer(changingWindowsetLayoutQuestion, oldWindowsetLayoutQuestion.CurrentFloatValue.ToString(), returnInformation.ProductSelectionWindowset, answeredBy);
											break;
										case QuestionTypes.String:
											paramInfo.LayoutQuestionsBusinessLogic.SetAnswer(changingWindowsetLayoutQuestion, oldWindowsetLayoutQuestion.CurrentStringValue, returnInformation.ProductSelectionWindowset, answeredBy);
											break;
										case QuestionTypes.Answered:
										case QuestionTypes.Answer:
											if (oldWindowsetLayoutQuestion.CurrentAnswer != null)
											{
												paramInfo.LayoutQuestionsBusinessLogic.SetAnswer(changingWindowsetLayoutQuestion, oldWindowsetLayoutQuestion.CurrentAnswer.ID, returnInformation.ProductSelectionWindowset, answeredBy);
											}
											break;
									}
									break;
								}
							}
						}
					}
				}

				// only applies to the first ProgressiveWall product
				if (paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.StackingType)
				{
					// StackingType and CenterStacked need SelectedAnswerTag and its value, or
					// .Value throws.
					paramInfo.ProductSelectionWindowset.StackingType = paramInfo.SelectedAnswerTag.StackingType.Value;
				}
				else if (paramInfo.CurrentQuestionInfo.QuestionClass == QuestionClass.CenterStacked)
				{
					paramInfo.ProductSelectionWindowset.CenterStacked = paramInfo.SelectedAnswerTag.HardcodedTrueFalseAnswer.Value;
				}
				else if (paramInfo.SelectedAnswerTag != null)
				{
					// A tag with no tree node is a layout answer. With no tag, the text answer is
					// used, for example a typed width.
					paramInfo.LayoutQuestionsBusinessLogic.SetAnswer(layoutQuestion, paramInfo.SelectedAnswerTag.Answer.ID, returnInformation.ProductSelectionWindowset, AnsweredBy.UserSelection);
				}
				else
				{
					paramInfo.LayoutQuestionsBusinessLogic.SetAnswer(layoutQuestion, paramInfo.SelectedAnswerText, returnInformation.ProductSelectionWindowset, AnsweredBy.UserSelection);
				}

                if (ShouldUseStackingTypeQuestion(paramInfo))
                {
                    BusinessLogicStacking.UpdateSideBySideStackingType(paramInfo.SideBySideParams);
                }

                QuestionInformation currentLayoutQuestionInfo = paramInfo.CurrentQuestionInfo;
				// Stacking questions have no layout Question, so their QuestionInformation is kept
				// as it is.
				if (currentLayoutQuestionInfo.QuestionClass != QuestionClass.StackingType && currentLayoutQuestionInfo.QuestionClass != QuestionClass.CenterStacked)
				{
					currentLayoutQuestionInfo = BusinessLogicQandA.GetLayoutQuestionInfo(layoutQuestion, returnInformation.ProductSelectionWindowset);
				}
                returnInformation.NewQuestion = RefreshLayoutQuestions(paramInfo, returnInformation.ProductSelectionWindowset, false, currentLayoutQuestionInfo, null);

				if (returnInformation.NewQuestion != null)
				{
					returnInformation.NewQuestionIndex = paramInfo.ProductSelectionSection.SubQuestions.IndexOf(returnInformation.NewQuestion);
				}
				else
				{
					//Only add the Apply Defaults Question after a window set is selected and there are no other questions to be answered.  RefreshLayout might return null
					//before all the questions are answered.
					ProcessApplyDefaultsQuestion(paramInfo, returnInformation);
				}
			}
			else if (nullAnswerSelected)
			{
				// A null answer clears the stored answer and returns the same question so that it
				// is asked again.
				paramInfo.CurrentQuestionInfo.AnswerBrandID = null;
				paramInfo.CurrentQuestionInfo.AnswerIntID = null;
				paramInfo.CurrentQuestionInfo.AnswerOverrideDisplayText = string.Empty;
				paramInfo.CurrentQuestionInfo.AnswerText = string.Empty;
				paramInfo.CurrentQuestionInfo.AnswerTreeNode = null;

				returnInformation.NewQuestion = paramInfo.CurrentQuestionInfo;
				returnInformation.NewQuestionIndex = paramInfo.CurrentQuestionIndex;
				returnInformation.ProductSelectionWindowset = null;
			}
			else if (selectApplyLineDefault)
			{
				returnInformation.ProductSelectionWindowset = paramInfo.ProductSelectionWindowset;
				returnInformation.NewQuestionIndex = -1;

				//Remove the selected question
				if (paramInfo.CurrentQuestionIndex != -1 && paramInfo.ProductSelectionSection.SubQuestions.Count > paramInfo.CurrentQuestionIndex)
				{
					paramInfo.ProductSelectionSection.SubQuestions.RemoveAt(paramInfo.CurrentQuestionIndex);
					if (paramInfo.SelectedAnswerTag != null && paramInfo.SelectedAnswerTag.HardcodedTrueFalseAnswer.HasValue)
					{
						returnInformation.ApplyLineDefaults = paramInfo.SelectedAnswerTag.HardcodedTrueFalseAnswer.Value;
					}
				}
			}

			//Auto advance Product Selection questions
			bool autoAdvance = paramInfo.AutoAdvance && returnInformation.NewQuestion != null;

			//Don't automatically advance on the apply defaults question
			if (autoAdvance && returnInformation.NewQuestion.QuestionClass == QuestionClass.ApplyLineDefaults)
			{
				autoAdvance = false;
			}

			//Don't automatically advance on group nodes
			if (autoAdvance && returnInformation.NewQuestion.TreeNode != null)
			{
				if (returnInformation.NewQuestion.TreeNode.NodeType == TreeNodeType.CatalogGroupingTreeNode ||
					returnInformation.NewQuestion.TreeNode.NodeType == TreeNodeType.SeriesFamilyNode)
				{
					// Brand and series nodes still advance unless the app groups by brand and
					// filters quick codes by brand. The brand must also not be a nomenclature
					// brand.
					if (paramInfo.ConfiguratorState == CurrentConfiguratorState.NormalOperation &&
						paramInfo.ConfiguratorAppConfig.EachBrandUsesSeparateNodeInProductTree &&
						paramInfo.ConfiguratorAppConfig.FilterQuickCodesByBrand &&
						!IsNomenclatureBrand(paramInfo.ConfiguratorAppConfig.Brands, returnInformation.NewQuestion.TreeNode.BrandID))
					{
						autoAdvance = false;
					}
				}
			}

			//If there is already a Part Selected, don't auto-advance.
			if (autoAdvance && paramInfo.SelectedAnswerTag != null && paramInfo.SelectedAnswerTag.TreeNode != null && paramInfo.SelectedAnswerTag.TreeNode.NodeType == TreeNodeType.PartTreeNode)
			{
				autoAdvance = false;
			}

			//If there are part questions, don't auto advance.
			if ((autoAdvance) && returnInformation.NewQuestion.PartsTreeNodeAnswers != null && returnInformation.NewQuestion.PartsTreeNodeAnswers.Count != 0 )
			{
				autoAdvance = false;
			}

			//Auto advance to part question
			AnswerTagList answers = null;
			AnswerTag selectedAnswer = null;

			// DEC and nomenclature selection are treated as change for the recursive calls. This
			// also means the layout and restore setup for those states is done only once.
			CurrentConfiguratorState gpsState = paramInfo.ConfiguratorState;

			if (gpsState == CurrentConfiguratorState.DEC || gpsState == CurrentConfiguratorState.NomenclatureSelection)
			{
				gpsState = CurrentConfiguratorState.ProductSelectionForChange;
			}

			if (autoAdvance)
			{
				// Tree answers and part answers together must be fewer than 2. Answers are then
				// fetched; they may include window sets and quick codes not counted here, so
				// answers.Count is checked again.
				if ((returnInformation.NewQuestion.TreeNodeAnswers == null ? 0 : returnInformation.NewQuestion.TreeNodeAnswers.Count) +
					(returnInformation.NewQuestion.PartsTreeNodeAnswers == null ? 0 : returnInformation.NewQuestion.PartsTreeNodeAnswers.Count) < 2) //More then 1 answer and no autoselect
				{

					if (returnInformation.NewQuestion.QuestionClass != QuestionClass.LayoutQuestion)
					{
						answers = GetAnswersForProductSelectionQuestion(returnInformation.NewQuestion, out selectedAnswer,
						                                                paramInfo.CurrentProductTree, paramInfo.QuickCodeList,
						                                                paramInfo.AllDataAccess, paramInfo.ProductSelectionSection);
					}
					else
					{
						answers = new AnswerTagList(BusinessLogicQandA.GetAnswersForQuestion(returnInformation.NewQuestion, out selectedAnswer, returnInformation.ProductSelectionWindowset.ParadigmPlusAppConfig.DisplayUnansweredAnswer, paramInfo.NumericDisplayParametersObject, paramInfo.WindowGroup, false, paramInfo.AllDataAccess));
					}

					if (answers.Count == 1)
					{
                        AnswerTag answer = answers[0];

                        // A single brand image answer stops the auto-advance, and the question is
                        // returned for the user.
                        if (answer.ProductTreeImageKind.HasValue && answer.ProductTreeImageKind.Value == ProductTreeImageType.CatalogGroupingTreeNodeImage)
                            return returnInformation;

                        // The advance replaces the next question that would have been restored, so
                        // one restore entry is discarded.
                        if (paramInfo.PreviouslySelectedQuestions != null && paramInfo.PreviouslySelectedQuestions.Count > 0)
                            paramInfo.PreviouslySelectedQuestions.Pop();

						return SelectProductSelectionAnswer(new SelectProductSelectionAnswerParams(paramInfo)
											{
												CurrentQuestionInfo = returnInformation.NewQuestion,
												CurrentQuestionIndex = returnInformation.NewQuestionIndex, 
												ProductSelectionWindowset = returnInformation.ProductSelectionWindowset, 
												ConfiguratorState = gpsState, 
												SelectedAnswerTag = answer, 
												SelectedAnswerText = null
											}, answeredBy);
					}
				}
			}

            // Restore the user's previous selections.
			if (paramInfo.RestoreProductSelectionAnswers && paramInfo.PreviouslySelectedQuestions != null && paramInfo.PreviouslySelectedQuestions.Count > 0 && returnInformation.NewQuestion != null && selectApplyLineDefault == false)
			{
				QuestionInformation oQuestionToRestore = paramInfo.PreviouslySelectedQuestions.Pop();

				while (oQuestionToRestore != null)
				{
					if (answers == null)
					{
						if (returnInformation.NewQuestion.QuestionClass != QuestionClass.LayoutQuestion)
						{
							answers = GetAnswersForProductSelectionQuestion(returnInformation.NewQuestion, out selectedAnswer, paramInfo.CurrentProductTree, paramInfo.QuickCodeList, paramInfo.AllDataAccess, paramInfo.ProductSelectionSection);
						}
						else
						{
							answers = new AnswerTagList(BusinessLogicQandA.GetAnswersForQuestion(returnInformation.NewQuestion, out selectedAnswer, returnInformation.ProductSelectionWindowset.ParadigmPlusAppConfig.DisplayUnansweredAnswer, paramInfo.NumericDisplayParametersObject, paramInfo.WindowGroup, false, paramInfo.AllDataAccess));
						}
					}
					// Answers are matched on display text first, so a renamed node will not match.
					AnswerTag solutionAnswer = answers.Where(x => x.AnswerText == oQuestionToRestore.AnswerText).FirstOrDefault();
					// This will properly select product answers for quick codes that are not at the brand node
					if (solutionAnswer == null 
							&& oQuestionToRestore.AnswerIntID.HasValue 
							&& oQuestionToRestore.QuestionClass == QuestionClass.WindowTreeNode && oQuestionToRestore.AnswerTreeNode == null)
					{
						var displayName = paramInfo.WindowGroup.DataAccess.GetWindowSetName(oQuestionToRestore.AnswerIntID.Value);
						if (!string.IsNullOrWhiteSpace(displayName))
						{
							solutionAnswer = answers.Where(x => x.AnswerText == displayName).FirstOrDefault(); ;
							//Handle Products at the third level for nomenclature
							if (solutionAnswer == null)
							{
								foreach (var answer in answers)
								{
									if (answer.ProductTreeImage != null && answer.ProductTreeImage.DisplayName == displayName)
									{
										solutionAnswer = answer;
										break;
									}
								}
							}
						}
					}

					if (solutionAnswer != null)
					{
						return SelectProductSelectionAnswer(new SelectProductSelectionAnswerParams(paramInfo)
											{
												CurrentQuestionInfo = returnInformation.NewQuestion,
												CurrentQuestionIndex = returnInformation.NewQuestionIndex, 
												ProductSelectionWindowset = returnInformation.ProductSelectionWindowset, 
												ConfiguratorState = gpsState, 
												SelectedAnswerTag = solutionAnswer, 
												SelectedAnswerText = null
											}, answeredBy);
					}
					else
					{
						foreach (AnswerTag answerTag in answers)
						{
							// With no name match, a product is taken that has the same product
							// type, base type, configuration and shape as the window set being
							// changed.
							if (answerTag.ProductTreeImageKind.HasValue && answerTag.ProductTreeImageKind.Value == ProductTreeImageType.ProductImage && paramInfo.SelectedWindowset != null && paramInfo.SelectedWindowset.ProductType != ProductTypes.None)
							{
								selectedProductImage = (WeltaRia.Data.WindowSetImages)answerTag.ProductTreeImage;
								var oAnswerWindowSet = paramInfo.AddFormBusinessLogicObject.RetrieveChosenWindowsetObject(selectedProductImage, paramInfo.WindowGroup, false, false);
								if (oAnswerWindowSet.ProductType == paramInfo.SelectedWindowset.ProductType
									&& oAnswerWindowSet.BaseProductType == paramInfo.SelectedWindowset.BaseProductType
									&& oAnswerWindowSet.ProductConfiguration == paramInfo.SelectedWindowset.ProductConfiguration
									&& oAnswerWindowSet.Shape == paramInfo.SelectedWindowset.Shape)
								{
									return SelectProductSelectionAnswer(new SelectProductSelectionAnswerParams(paramInfo)
																		{
																			CurrentQuestionInfo = returnInformation.NewQuestion,
																			CurrentQuestionIndex = returnInformation.NewQuestionIndex,
																			ProductSelectionWindowset = returnInformation.ProductSelectionWindowset,
																			ConfiguratorState = gpsState,
																			SelectedAnswerTag = answerTag,
																			SelectedAnswerText = null
														}, answeredBy);
								}
							}
						}
						// Move to the previous question
						if (paramInfo.PreviouslySelectedQuestions.Count > 0)
						{
							oQuestionToRestore = paramInfo.PreviouslySelectedQuestions.Pop();
						}
						else
						{
							oQuestionToRestore = null;
						}
					}
				}
			}

			//Don't allow quick code design to change the last technology screen. This shouldn't have ever been allowed in 
			//the first place.
			if (gpsState == CurrentConfiguratorState.ProductSelectionForChange ||
				gpsState == CurrentConfiguratorState.NormalOperation ||
				(gpsState == CurrentConfiguratorState.ProductSelectionForMulledUnit &&
				  !ContextUsesWebCpApi(paramInfo.WebContext) && !paramInfo.IsStepsConfigurator))
			{
				// The last question is made a hard stop, so quick code design cannot skip past it.
				if (returnInformation.NewQuestionIndex > -1)
				{
					paramInfo.ProductSelectionSection.SubQuestions[paramInfo.ProductSelectionSection.SubQuestions.Count - 1].StopType = StopTypeEnum.AlwaysStop;
				}
			}
			return returnInformation;
		}

		/// <summary>
		/// Copies answers onto target's visible, unlocked layout questions, matched by backend
		/// name. Returns true only if every such question ends up with the same answer as in the
		/// source.
		/// </summary>
		private static bool SyncLayoutQuestions(AWindowset source, AWindowset target)
		{
			var allQuestionsAnswered = true;
			foreach (Question targetQuestion in target.LayoutQuestions)
			{
				// When target.ShowLayoutQuestions is false, no question is checked and the result
				// is true.
				if (targetQuestion.Visible && !targetQuestion.Locked && target.ShowLayoutQuestions)
				{
					var sourceQuestion = source.LayoutQuestions[targetQuestion.BackendName];
					if (sourceQuestion == null || !sourceQuestion.Visible || sourceQuestion.IsNotAnswered(true))
					{
						allQuestionsAnswered = false;
						continue;

					}

					var questionSynched = false;
					switch (targetQuestion.QuestionType)
					{
						case QuestionTypes.Float:
							if (sourceQuestion.QuestionType == QuestionTypes.Float)
							{
								if (targetQuestion.CurrentFloatValue != sourceQuestion.CurrentFloatValue)
								{
									target.TrackLayoutQuestionChange(targetQuestion, sourceQuestion.CurrentFloatValue, sourceQuestion.AnsweredBy);
								}
								// The result is checked again after the change, since
								// TrackLayoutQuestionChange may reject or alter the value.
								questionSynched = targetQuestion.CurrentFloatValue == sourceQuestion.CurrentFloatValue;
							}
							break;
						case QuestionTypes.String:
							if (sourceQuestion.QuestionType == QuestionTypes.String)
							{
								if (targetQuestion.CurrentStringValue != sourceQuestion.CurrentStringValue)
								{
									target.TrackLayoutQuestionChange(targetQuestion, sourceQuestion.CurrentStringValue, sourceQuestion.AnsweredBy);
								}
								questionSynched = targetQuestion.CurrentStringValue == sourceQuestion.CurrentStringValue;
							}
							break;
						case QuestionTypes.Answered:
						case QuestionTypes.Answer:
							if (sourceQuestion.QuestionType == QuestionTypes.Answered || sourceQuestion.QuestionType == QuestionTypes.Answer)
							{
								// Answers are matched by backend name. If the target has no
								// visible answer with that name, the question does not count as
								// synced.
								var answer = targetQuestion.Answers[sourceQuestion.CurrentAnswerBackendName];
								if (answer != null && answer.Visible)
								{
									if (targetQuestion.CurrentAnswer != answer)
									{
										target.TrackLayoutQuestionChange(targetQuestion, answer, sourceQuestion.AnsweredBy);
									}
									questionSynched = targetQuestion.CurrentAnswer == answer;
								}
							}
							break;
					}
					if (!questionSynched)
					{
						allQuestionsAnswered = false;
					}
				}
			}

			return allQuestionsAnswered;
		}

		public static void ResetProductSelectionQuestionStopType(QuestionInformation Question)
		{
			// Only unlocked, unanswered questions must stop; every other question may be passed
			// over.
			Question.StopType = !Question.IsLocked && Question.IsUnanswered() ? StopTypeEnum.AlwaysStop : StopTypeEnum.NotRequired;
		}

		private static bool ShouldFilterByNeighboringWindowset(SelectProductSelectionAnswerParams paramInfo)
		{
			return paramInfo.CurrentProductTree.IsFilteredByNeighboringWindowset;
		}
		
		/// <summary>
		/// The order of checks matters. Gather ID only wins over everything else. Web Quote and the
		/// Cp API contexts keep layout questions even for mulled units.
		/// </summary>
		private static bool ShouldOmitAllLayoutQuestions(SelectProductSelectionAnswerParams paramInfo)
		{
			if(paramInfo.GatherWindowSetIDOnly)
			{
				// during MtoP conversion, the window set selection is omitted.
				return true;
			}
            if (paramInfo.WebContext == WebConfiguratorContext.Quote)
            {
                // CenterPoint Web Quote uses layout question based section #2.
                return false;
            }
			if (ContextUsesWebCpApi(paramInfo.WebContext) || paramInfo.IsStepsConfigurator)
			{
				// CenterPoint Admin Console and the Configurator both need the layout questions.
				return false;
			}
			if (paramInfo.ConfiguratorState == CurrentConfiguratorState.ProductSelectionForMulledUnit)
			{
				// For mulled units, the setLayoutQuestion is called from the calling method.
				return true;
			}
			return false;
		}

        private static bool ShouldUseStackingTypeQuestion(SelectProductSelectionAnswerParams paramInfo)
        {
            if (paramInfo.IsStepsConfigurator || ContextUsesWebCpApi(paramInfo.WebContext))
            {
                // ensure side-by-side rules are loaded when browsing in the Admin Console and the Configurator.
                if (ShouldFilterByNeighboringWindowset(paramInfo))
                {
                    return true;
                }
            }
            return false;
        }

		/// <summary>
		/// The number wide question is omitted only when filtering by a neighbouring window set
		/// without the stacking question. It is never omitted in Web Quote.
		/// </summary>
		private static bool ShouldOmitNumberWide(SelectProductSelectionAnswerParams paramInfo)
		{
			if (paramInfo.WebContext == WebConfiguratorContext.Quote)
			{
				return false;
			}
		    if (!ShouldFilterByNeighboringWindowset(paramInfo))
		    {
		        return false;
		    }
            if (ShouldUseStackingTypeQuestion(paramInfo))
            {
                return false;
            }
		    return true;
		}

		internal static bool ContextUsesWebCpApi(WebConfiguratorContext context)
		{
			return context == WebConfiguratorContext.CpAdmin
				|| context == WebConfiguratorContext.CpQuote
				|| context == WebConfiguratorContext.CpQuoteRo
				|| context == WebConfiguratorContext.DesktopRo;
		}

		/// <summary>
		/// If a window set is selected to be stacked with another window set, this runs the side-by-side 
		/// stacking procedure.
		/// </summary>
        private static void PerformSideBySideInitialLogic(SelectProductSelectionAnswerParams paramInfo, AWindowset selectedWindowset)
		{
			// A side-by-side stack still pending from an earlier pick is cancelled before the new
			// stack starts.
			if (paramInfo.SideBySideParams.NewWindowset != null && paramInfo.SideBySideParams.WindowGroup.WindowSets.Contains(paramInfo.SideBySideParams.NewWindowset))
			{
				paramInfo.AddFormBusinessLogicObject.PerformUserCanceledSideBySideStack(paramInfo.SideBySideParams);
			}

			paramInfo.SideBySideParams.Initialize(paramInfo.WindowGroup, selectedWindowset, paramInfo.CurrentProductTree.SelectedMullingSites, false);
			paramInfo.SideBySideParams.ChooseNumberWideBeforeStackingType = true;	//Always the case under this circumstance.

			paramInfo.AddFormBusinessLogicObject.PerformSideBySideInitialLogic(paramInfo.SideBySideParams);

			if (paramInfo.SideBySideParams.MullingSites != null && paramInfo.SideBySideParams.MullingSites.Count != 0)	// If side by side stacking logic completed, display window
			{
				paramInfo.AddFormBusinessLogicObject.PerformBeforeSideBySideStackStart(paramInfo.SideBySideParams);
			}

		}
		private static void ProcessApplyDefaultsQuestion(SelectProductSelectionAnswerParams paramInfo, SelectProductSelectionAnswerReturn returnInformation)
		{
			// Clears the next question first, so a null result means the section is done.
			returnInformation.NewQuestion = null;
			returnInformation.NewQuestionIndex = -1;
			//Only add the Apply Defaults Question after a window set is selected and there are no other questions to be answered.
			if (paramInfo.ConfiguratorState == CurrentConfiguratorState.NormalOperation || (paramInfo.ConfiguratorState == CurrentConfiguratorState.ProductSelectionForChange && paramInfo.ChangeWorkflowIsForClearAnswers))
			{
				if (paramInfo.UserConfigurationChanges != null)
				{
					if (paramInfo.WebContext == WebConfiguratorContext.Configurator || paramInfo.WebContext == WebConfiguratorContext.OrderReview
						|| ContextUsesWebCpApi(paramInfo.WebContext))
					{
						//Get the Brand ID if there is a window set.
						int brandID = paramInfo.WindowGroup.DataAccess.CurrentBrandID;
						if (returnInformation.ProductSelectionWindowset != null)
						{                
							brandID = returnInformation.ProductSelectionWindowset.DataAccess.CurrentBrandID;
						}

						//Only add the Apply Defaults question if there are suggested fields.
						if (paramInfo.UserConfigurationChanges.HasSuggestedChanges(UserConfigurationChangeWorkflows.ApplyLineDefaults, brandID))
						{
							returnInformation.NewQuestion = AddApplyDefaultsQuestion(paramInfo.ProductSelectionSection,
																	paramInfo.ConfiguratorAppConfig.ApplyDefaultsQuestionName, brandID);
							returnInformation.NewQuestionIndex = paramInfo.ProductSelectionSection.SubQuestions.IndexOf(returnInformation.NewQuestion);
						}
					}
				}
			}
		}

		private static QuestionInformation AddApplyDefaultsQuestion(QuestionSectionInformation productSelectionSection, string applyDefaultsQuestionName, int brandID)
		{
			var questionInfo = new QuestionInformation();
			questionInfo.BrandID = brandID;
			questionInfo.QuestionClass = QuestionClass.ApplyLineDefaults;
			questionInfo.IsLocked = false;
			questionInfo.QuestionText =
				string.IsNullOrEmpty(applyDefaultsQuestionName) ? Strings.ApplyLineDefaults_QuestionText : applyDefaultsQuestionName;
			questionInfo.UniqueIdentifier = BusinessLogicQandA.APPLY_DEFAULTS_ID;
			questionInfo.StopType = StopTypeEnum.NotRequired;
			productSelectionSection.AddSubQuestion(questionInfo);

			return questionInfo;
		}

        /// <summary>
		/// Taking the treenode of the question being added to product selection, the method checks to see if there is
		/// a Part that is mapped to the node, and then gets all the appropriate nodes through the PartDataAccess methods.
		/// The reason the method takes in the additional database parameter instead of just getting it off the PartsDataAccess object
		/// is because we are locking the PartsDataAccess object but the DataAccess method we are calling switches and locks it anyway,
		/// creating a dead-lock.  That method is not calling this method, so from this part of the code, we can get the additional db id for
		/// the brand.
		/// </summary>
		/// <param name="questionToAddPartsTo">The current question the node is being added to.  If this reference is here, the question being processed will have its PartTreeNodeAnswers added to it.</param>
		/// <param name="partsDataAccess">A reference to the PartsDataAccess object.</param>
		/// <param name="allPartTreeNodesByAdditionalDatabaseID">Cache of all part tree nodes per additional database ID.</param>
		public static void SetPartDataForQuestion(QuestionInformation questionToAddPartsTo, ZALDETIA.PartsConfigurator.Data.IDataAccess partsDataAccess, Dictionary<int, List<ZALDETIA.PartsConfigurator.PartTreeNode>> allPartTreeNodesByAdditionalDatabaseID)
		{
			// A category tab has no part mappings, so none are looked up.
			if (questionToAddPartsTo.TreeNode == null || questionToAddPartsTo.TreeNode.NodeType == TreeNodeType.ProductCategorySelectionTab)
			{
				return;
			}

			int treeNodeID = questionToAddPartsTo.TreeNode.ID;
			int additionalDBID = partsDataAccess.GetAdditionalDataBaseID(questionToAddPartsTo.BrandID);

			// A negative ID means the brand has no additional database, so no part answers are
			// set.
			if(additionalDBID < 0)
			{
				return;
			}

			List<ZALDETIA.PartsConfigurator.PartTreeNode> allPartTreeNodesForThisAdditionalDatabase;
			// Part tree nodes are cached per database in the caller's dictionary, so each database
			// is read once.
			if (!allPartTreeNodesByAdditionalDatabaseID.TryGetValue(additionalDBID, out allPartTreeNodesForThisAdditionalDatabase))
			{
				allPartTreeNodesForThisAdditionalDatabase = partsDataAccess.GetAllTreeNodes(additionalDBID);
				allPartTreeNodesByAdditionalDatabaseID[additionalDBID] = allPartTreeNodesForThisAdditionalDatabase;
			}

			ArrayList alAllPartsForThisTreeNode = new ArrayList();
			// The tree node ID is passed as a string, and an empty string is passed as the second
			// argument.
			List<ZALDETIA.PartsConfigurator.Data.ListTreeParent> mappedParts = partsDataAccess.GetMappedTreePosition(treeNodeID.ToString(), "", questionToAddPartsTo.BrandID, false);
			
			if (mappedParts != null && mappedParts.Count > 0)
			{
				foreach (ZALDETIA.PartsConfigurator.Data.ListTreeParent item in mappedParts)
				{
					var treeNodeMap = allPartTreeNodesForThisAdditionalDatabase.Where(i => i.ID == item.TreeID);

					if (treeNodeMap.Count() > 0)
					{
						NormalTreeNode ptn = ConvertPartTreeNodeToNormalTreeNode(treeNodeMap.First(), questionToAddPartsTo.TreeNode, allPartTreeNodesForThisAdditionalDatabase);
						alAllPartsForThisTreeNode.Add(ptn);
					}
				}   
			}

			// Always set, even to an empty list. Non-null marks the question as having been
			// checked for parts.
			questionToAddPartsTo.PartsTreeNodeAnswers = alAllPartsForThisTreeNode;
		}

		/// <summary>
		/// This is a recursive method to build up the children of the node passed in.
		/// </summary>
		/// <param name="node">The Part's PartTreeNode.</param>
		/// <param name="parentNode">The parent of the node being converted.</param>
		/// <param name="allTreeNodesForAdditionalDatabase">A copy of the same logic performed in the recursion is performed.</param>
		/// <returns>The converted NormalTreeNode object populated with its children.</returns>
		public static NormalTreeNode ConvertPartTreeNodeToNormalTreeNode(ZALDETIA.PartsConfigurator.PartTreeNode node, TreeNode parentNode, List<ZALDETIA.PartsConfigurator.PartTreeNode> allTreeNodesForAdditionalDatabase)
		{
			NormalTreeNode currentTreeNode = new NormalTreeNode();
			currentTreeNode.BrandID = parentNode.BrandID;
			currentTreeNode.DisplayName = node.Label;
			currentTreeNode.ImageRelativePath = node.ImageLocation;
			currentTreeNode.Parent = parentNode;
			currentTreeNode.QuestionName = node.QuestionName;
			currentTreeNode.NodeType = TreeNodeType.PartTreeNode;
			currentTreeNode.PartTreeNodeID = node.ID;
			currentTreeNode.Tag = node;

			var children = allTreeNodesForAdditionalDatabase.Where(i => i.ParentID == node.ID);

			// Where never returns null, so Children is always set, and it is empty for a leaf. A
			// ParentID cycle in the part data would recurse without end.
			if (children != null)
			{
				currentTreeNode.Children = new ArrayList();
				foreach (ZALDETIA.PartsConfigurator.PartTreeNode childNode in children)
				{
					currentTreeNode.Children.Add(ConvertPartTreeNodeToNormalTreeNode(childNode, currentTreeNode, allTreeNodesForAdditionalDatabase));
				}
			}


			return currentTreeNode;
		}

		public static bool IsNomenclatureBrand(BrandList brands, int brandID)
		{
			var brand = brands.Find(brandID);
			return brand != null && brand.DefinesNomenclature;
		}

		/// <summary>
		/// Returns the first brand that defines nomenclature, or -1 when there is none.
		/// </summary>
		public static int FindNomenclatureBrandID(BrandList brands)
		{
			var nomenclatureBrandID = -1;

			foreach (Brand brand in brands)
			{
				if (brand.DefinesNomenclature)
				{
					nomenclatureBrandID = brand.BrandID;
					break;
				}
			}
			return nomenclatureBrandID;
		}

		/// <summary>
		/// This method should refresh the question information based on the window set and layout questions available.  We should only be listing
		/// the unanswered layout question (and remove all answered one).
		/// </summary>
		/// <returns>The topmost unanswered layout question.</returns>
		private static QuestionInformation RefreshLayoutQuestions(SelectProductSelectionAnswerParams paramInfo, AWindowset windowSet, bool skipNumberWideQuestion, QuestionInformation previousQuestion, Question KnownLayoutQuestionToSelect)
		{
			// Rebuilds every layout, stacking and center stacked question in the section from the
			// window set. It returns the one to ask next, or null when none is left.
			QuestionInformation returnValue = null;

			List<QuestionInformation> alQuestionsToAdd = new List<QuestionInformation>();
			List<QuestionInformation> alPossibleQuestionsToRemove = new List<QuestionInformation>();

			//Generate a list of questions to remove.
			foreach (QuestionInformation qi in paramInfo.ProductSelectionSection.SubQuestions)
			{
				if (qi.QuestionClass == QuestionClass.LayoutQuestion
                    || qi.QuestionClass == QuestionClass.StackingType
                    || qi.QuestionClass == QuestionClass.CenterStacked)
				{
					alPossibleQuestionsToRemove.Add(qi);
				}
			}

			// Removed in a second loop, because removing while iterating SubQuestions would break
			// the enumeration.
			foreach (var qiRemove in alPossibleQuestionsToRemove)
			{
				paramInfo.ProductSelectionSection.SubQuestions.Remove(qiRemove);
			}

			//Get All Layout Questions
			foreach (var questionInfo in BusinessLogicQandA.GetLayoutQuestions(windowSet, ShouldOmitNumberWide(paramInfo), false))
			{
				alQuestionsToAdd.Add(questionInfo);
			}

		    if (ShouldUseStackingTypeQuestion(paramInfo) && !windowSet.ParadigmPlusAppConfig.HideStackingRules)
		    {
		        if(paramInfo.SideBySideParams.AllowCustomAlignmentAnswer)
		        {
		            alQuestionsToAdd.Add(BusinessLogicQandA.GetStackingTypeQuestion(windowSet));
                }
                // The center stacked question is offered only when stacking rules allow it.
                if (BusinessLogicStacking.AllowCenterStacked(paramInfo.SideBySideParams.BeforeStackingRulesDisplayed))
                {
                    alQuestionsToAdd.Add(BusinessLogicQandA.GetCenterStackedQuestion(windowSet));
                }
            }
			if (alQuestionsToAdd.Count > 0)
			{
				//Add those to the list by tree order
				paramInfo.ProductSelectionSection.SubQuestions.AddRange(alQuestionsToAdd);
			}

			//This is a hack when we have the pricing steps set default.  When P+ tells us specifically which question to show,
			//don't decide if the old logic would have worked.  This only works if the current layout question is the one we want to
			//show next.
			if (KnownLayoutQuestionToSelect != null)
			{
				foreach (QuestionInformation qDisplay in paramInfo.ProductSelectionSection.SubQuestions)
				{
					if (qDisplay.Question == KnownLayoutQuestionToSelect)
					{
						returnValue = qDisplay;
						break;
					}
				}
			}
			else
			{
				bool answeredOnce = false;
				//Go through all the questions
				foreach (QuestionInformation qiDisplay in paramInfo.ProductSelectionSection.SubQuestions)
				{
					if (qiDisplay.QuestionClass == QuestionClass.LayoutQuestion && !qiDisplay.IsLocked)
					{
						if (!skipNumberWideQuestion || qiDisplay.Question.LayoutQuestionType != LayoutQuestionTypes.WindowWidthDecimal)
						{
							// The first unlocked layout question after the previous one in
							// QuestionOrder is chosen. After a matching answered question, the
							// next one is taken whatever its order.
							if (previousQuestion == null || answeredOnce || previousQuestion.Question == null || qiDisplay.Question.QuestionOrder > previousQuestion.Question.QuestionOrder)
							{
								returnValue = qiDisplay;
								break;
							}

							// The previous question is matched by unique ID, or by display name
							// when the ID is empty. An unanswered match is asked again.
							if ((!qiDisplay.UniqueIdentifier.Equals(Guid.Empty) && qiDisplay.UniqueIdentifier.Equals(previousQuestion.UniqueIdentifier)) || (previousQuestion.Question != null && qiDisplay.Question.DisplayName == previousQuestion.Question.DisplayName))
							{
								if (qiDisplay.QuestionType != null && qiDisplay.IsUnanswered())
								{
									returnValue = qiDisplay;
								}
								else
								{
									answeredOnce = true; // may have selected the last answered question
								}
							}
						}
					}
				}
			}

			return returnValue;
		}


	    internal static QuestionSectionInformation ConstructProductSelectionSectionForWindowSet(ProductTreeInfo currentProductTree,
                                                                                                AWindowset windowSet,
                                                                                                AWindowGroup windowGroup,
	                                                                                            MultiBrandDataAccess allDataAccess,
                                                                                                AddFormBusinessLogic addFormBusinessLogic,
	                                                                                            CurrentConfiguratorState currentConfiguratorState,
	                                                                                            BusinessLogicLayoutQuestions layoutQuestionsBusinessLogic,
	                                                                                            NumericDisplayParameters numericDisplayParameters)
	    {
	        QuestionSectionInformation productSelectionSection = BusinessLogicQandA.RefreshProductSelectionQuestions(null,
	            currentProductTree.ProductTree, false, false, windowSet, 0, windowGroup, allDataAccess);
	        // The last generated product selection question is used as the previous question, so
	        // the first layout question is chosen.
	        int productSelectionQuestionIndex = productSelectionSection.SubQuestions.Count - 1;
	        QuestionInformation productSelectionQuestionInfo = productSelectionSection.SubQuestions[productSelectionQuestionIndex];
           
	        var selectProductSelectionAnswerParams = new SelectProductSelectionAnswerParams(addFormBusinessLogic, allDataAccess, true,	//gatherWindowSetIDOnly not needed here, layout questions are refreshed separately.
				currentConfiguratorState, currentProductTree, productSelectionQuestionIndex,
				productSelectionQuestionInfo, layoutQuestionsBusinessLogic, numericDisplayParameters, false,
				productSelectionSection, windowSet, true, null, null,
				windowSet, windowGroup);

	        RefreshLayoutQuestions(selectProductSelectionAnswerParams, windowSet, false, productSelectionQuestionInfo, null);
	        return productSelectionSection;
	    }

	    /// <summary>
		/// This method returns the Answers for the Product Selection Questions as TreeNodes
		/// </summary>
		/// <returns>ArrayList containing TreeNode objects</returns>
		public static AnswerTagList GetAnswersForProductSelectionQuestion(QuestionInformation questionInfo, out AnswerTag selectedAnswer, ProductTreeInfo productTree, List<QuickCode> quickCodes, MultiBrandDataAccess allDataAccess, QuestionSectionInformation productSelectionSection)
		{
			selectedAnswer = null;
			var answerTagList = new AnswerTagList();

            // A cached list is copied, so the caller may change it. Cached images are reset so
            // that deep search rebuilds them.
            if (questionInfo.CachedAnswers != null)
			{
				selectedAnswer = questionInfo.CachedSelectedAnswer;
                answerTagList.AddRange(questionInfo.CachedAnswers);
				//To prevent deep search issues
				foreach (var answerTag in answerTagList)
				{
					ProductTreeInfo.ResetCachedTreeImage(answerTag.ProductTreeImage);
				}
				return answerTagList;
			}

		    // Settings are read from the first product selection brand, and this throws if there
		    // are none.
		    var configuratorAppConfig = allDataAccess.ProductSelectionBrands.First().ParadigmPlusAppConfig;
		    var brandIds = new List<int>();

			if (questionInfo.TreeNode == null) //Get the top level tree nodes.
			{
				if (questionInfo.QuestionClass == QuestionClass.WindowTreeNode)
				{
					// Top-level answers put the question's brand first and then the other brands.
					// brandIds[0] becomes the node the rest hang from as siblings.
					brandIds.Add(questionInfo.BrandID);
					brandIds.AddRange(allDataAccess.ProductSelectionBrands
						.Where(x => x.CurrentBrandID != questionInfo.BrandID)
						.Select(x => x.CurrentBrandID));
				}
			}
			else if (questionInfo.TreeNode.NodeType == TreeNodeType.CatalogGroupingTreeNode
				|| questionInfo.TreeNode.NodeType == TreeNodeType.SeriesFamilyNode)
			{
				// This question was produced by a brand.
				brandIds.Add(questionInfo.BrandID);
			}
			else if (questionInfo.TreeNode.NodeType == TreeNodeType.ProductCategorySelectionTab && !configuratorAppConfig.EachBrandUsesSeparateNodeInProductTree)
			{
				//We know this is not the main window, or there wouldn't be an answer for it.
				brandIds.AddRange(allDataAccess.ProductSelectionBrands.Where(x => !x.IsNomenclatureBrand).Select(x => x.CurrentBrandID));
			}

			NormalTreeNode nomenclatureBrandNode = null;
			if(brandIds.Count != 0)
		    {
                if (productTree.RestrictToWindowsets != null)
                {
                    //Remove brand with empty hash sets because the nomenclature selection included no tree nodes for them.
                    foreach (KeyValuePair<int, HashSet<int>> brandIdAndRestrictToWindowsets in productTree.RestrictToWindowsets)
                    {
                        // A null set means no restriction. An empty set means the brand matched
                        // nothing and is removed.
                        if (brandIdAndRestrictToWindowsets.Value != null && brandIdAndRestrictToWindowsets.Value.Count == 0)
                        {
                            brandIds.Remove(brandIdAndRestrictToWindowsets.Key);
                        }
                    }
                }
		        if (brandIds.Count != 0)
		        {
		            nomenclatureBrandNode = new NormalTreeNode();
		            nomenclatureBrandNode.BrandID = brandIds[0];
					// ID 0 stands for the brand root and must not be a real product node ID.
					nomenclatureBrandNode.ID = 0; //Don't want it to match an Qrigin key for a product w Br ID 0.

					foreach (var brandID in brandIds)
		            {
		                if (brandID != nomenclatureBrandNode.BrandID)
		                {
		                    var siblingNode = new NormalTreeNode();
		                    siblingNode.BrandID = brandID;
		                    siblingNode.ID = 0; //Don't want it to match an Qrigin key for a product w Br ID 0.
		                    nomenclatureBrandNode.Siblings.Add(siblingNode);
		                }
		            }
		        }
		    }
		    else if (questionInfo.TreeNode != null && questionInfo.TreeNode.NodeType == TreeNodeType.ProductGroupingTreeNode)
			{
				nomenclatureBrandNode = (NormalTreeNode)questionInfo.TreeNode;	//hit for drill down from a nomenclature layout question.
			}

            // Only show answers that meet the search assessment when applicable.
		    List<AnswerTag> layoutQuestionAnswers = BusinessLogicQandA.GetTreeNodeChildrenAnswers(questionInfo, allDataAccess, configuratorAppConfig, productTree.RequiredBrandID.HasValue, productTree.RequiredBrandID.GetValueOrDefault(-1)).ToList();
			// Aways show the productTreeImageKind = ProductImage... just like current answers...
			List<AnswerTag> productTreeImageAnswers = null;
			if (nomenclatureBrandNode != null)
			{
				//Testing for GPS by using an actual brand, which might not be a nomenclature brand.  This way, GPS still works
				//with brands that are not nomenclature brands.
				productTreeImageAnswers = BusinessLogicQandA.GetTreeNodeWindowSetAndQuickCodeAnswers(nomenclatureBrandNode, productTree, quickCodes, allDataAccess).ToList();

				FilterWindowsetAnswersByProductCategory(productTreeImageAnswers, productSelectionSection, configuratorAppConfig, allDataAccess);

				FilterWindowsetAnswersByGPS(productTreeImageAnswers, questionInfo, productSelectionSection, allDataAccess);
			}

			// Answers are merged in tree order only when both layout answers and window set
			// answers exist.
			bool treeReorderingRequired = productTreeImageAnswers != null && productTreeImageAnswers.Count != 0 && layoutQuestionAnswers != null && layoutQuestionAnswers.Count() != 0;

			//Need tree order if the nomenclature roots exist at the top of the product selection tree.
			//Because we are merging concepts, there is a good chance that the product selection setting about brand grouping can mix Brands, so we don't check for
			//that setting here.
			if (treeReorderingRequired)
			{
				// Brands mixed without brand nodes can only be merged in tree order when every
				// answer comes from one brand.
				if (nomenclatureBrandNode != null && nomenclatureBrandNode.Siblings.Count > 0 && !configuratorAppConfig.EachBrandUsesSeparateNodeInProductTree)
				{
					//0-th element guaranteed, or we didn't do tree reordering.
					int iFirstBrandID = GetBrandForProductTreeAnswer(layoutQuestionAnswers.First());

					treeReorderingRequired = layoutQuestionAnswers.All(x => GetBrandForProductTreeAnswer(x) == iFirstBrandID) &&
						productTreeImageAnswers.All(x => GetBrandForProductTreeAnswer(x) == iFirstBrandID);
				}
			}

			//Normal logic where we add children of selected products.
			//If EachBrandUsesSeparateNodeInProductTree works as expected, we do want that behavior when only nomenclature brands are active.

			//Answers can't be in tree order if the layout question could be displayed, since the layout question tree node children need to
			//go at the bottom of the answers.
			//In the case that there are no layout questions, there is no tree node, so we can define these being tree order.
			//In the case where the current answer is layout question with it's selected product child nodes at the top, drilling down will
			//be wrong, and currently there is no way to test this, since layout question answers cannot be at the same level as product selections.
			if (!treeReorderingRequired)
			{
				if (layoutQuestionAnswers != null)
				{
					answerTagList.AddRange(layoutQuestionAnswers);
				}
				if (productTreeImageAnswers != null)
				{
					answerTagList.AddRange(productTreeImageAnswers);
				}
			}
			else
			{
				foreach (AnswerTag answerTag in BusinessLogicQandA.MergeTreeNodeWindowSetsAndQuickCodesByTreeOrder(productTreeImageAnswers, layoutQuestionAnswers)) //Layout question last depricated
				{
					answerTagList.Add(answerTag);
				}
			}

			foreach (AnswerTag answer in answerTagList)
			{
				// The first answer that matches is selected; any later matches are ignored.
				if (selectedAnswer == null && BusinessLogicQandA.ProductTreeQuestionAnswerMatches(questionInfo, answer))
				{
					selectedAnswer = answer;
				}

				GetBrandMarketingText(questionInfo, allDataAccess.All, answer);

                if ((answer.TreeNode != null && (answer.TreeNode.NodeType == TreeNodeType.ProductGroupingTreeNode ||
                                                answer.TreeNode.NodeType == TreeNodeType.CatalogWindowSetTreeNode)) ||
				    (answer.ProductTreeImageKind != null && answer.ProductTreeImageKind == ProductTreeImageType.ProductImage))
				{
					//This is redundant for current answers, but not current answers.  To keep it simple, we always do it.
					int brandID = GetBrandForProductTreeAnswer(answer);
					IAppDataAccess dataAccess;
					if (allDataAccess.All.TryGetValue(brandID, out dataAccess))
					{
						((MIREVELLibrary)dataAccess.GetLibrary()).OverrideAnswerDisplayPropertiesTreeNodeAnswer(new OverrideAnswerDisplayPropertiesTreeNodeAnswerParam(answer.TreeNode, answer.OriginalMarketingText, answer.OverriddenProperties));
					}
				}
			}
			//Based on the configurator settings which need to be considered during cached.....
            questionInfo.CachedAnswers = new AnswerTagList(answerTagList);
			questionInfo.CachedSelectedAnswer = selectedAnswer;

			return answerTagList;
		}

		private static int GetBrandForProductTreeAnswer(AnswerTag answer)
		{
			return answer.BrandID.HasValue ? answer.BrandID.Value : -1;
		}

	    private static void FilterWindowsetAnswersByProductCategory(List<AnswerTag> answers, QuestionSectionInformation productSelectionSection, ParadigmPlusAppConfig configuratorAppConfig, MultiBrandDataAccess allDataAccess)
		{
			if (answers.Count == 0)
			{
				return;
			}

			var currentCategoryId = GetCurrentProductCategoryID(productSelectionSection, configuratorAppConfig);

			// A category ID of 0 means no category is selected, and nothing is filtered.
			if (currentCategoryId != 0)
			{
				for (var i = answers.Count - 1; i >= 0; i--)
				{
					var answer = answers[i];
					
					if (answer.ProductTreeImageKind != null 
						&& answer.ProductTreeImageKind == ProductTreeImageType.ProductImage
						&& !FilterProductCategoryWindowset(answer.IntID.Value, answer.BrandID.Value, allDataAccess.All, configuratorAppConfig, currentCategoryId))
					{
						answers.RemoveAt(i);
					}
				}
			}
		}

		/// <summary>
		/// Filters the window set answers by the selected series family node
		/// As a sanity check, this only happens for product selection (nomencalture) brands
		/// </summary>
		/// <param name="answers">answers for filtering</param>
		/// <param name="questionInfo">question next to be selected by user</param>
		/// <param name="productSelectionSection">product selection section containing tree node information</param>
		/// <param name="allDataAccess">Data access to the individual brands</param>
		private static void FilterWindowsetAnswersByGPS(List<AnswerTag> answers, QuestionInformation questionInfo, QuestionSectionInformation productSelectionSection, MultiBrandDataAccess allDataAccess)
		{
			if (answers.Count == 0)
			{
				return;
			}

			GpsSeriesFamilyNodeData gpsNodeData = null;

			// Throws KeyNotFoundException if the question's brand has no data access.
			if (!allDataAccess.All[questionInfo.BrandID].IsNomenclatureBrand)
			{
				var selectedSeriesFamily = ItemBusinessLogic.GetSelectedSeriesFamilyNode(productSelectionSection);
				if (selectedSeriesFamily != null)
				{
					gpsNodeData = selectedSeriesFamily.Tag as GpsSeriesFamilyNodeData;
				}
			}

			// With a selected series family, brand image answers are dropped, and only that
			// family's window sets stay.
			if (gpsNodeData != null)
			{
				for (var i = answers.Count - 1; i >= 0; i--)
				{
					var answer = answers[i];
					if (answer.ProductTreeImageKind != null
						&& answer.ProductTreeImageKind == ProductTreeImageType.CatalogGroupingTreeNodeImage)
					{
						answers.RemoveAt(i);
						continue;
					}
					if (answer.ProductTreeImageKind != null
						&& answer.ProductTreeImageKind == ProductTreeImageType.ProductImage
						&& !gpsNodeData.WindowSetIDs.Contains(answer.IntID.Value))
					{
						answers.RemoveAt(i);
					}
				}
			}
		}

		/// <summary>
		/// Gets the current product category ID.
		/// </summary>
		/// <param name="productSelectionSection">The product selection section.</param>
		/// <param name="configuratorAppConfig">The configurator app config.</param>
		/// <returns></returns>
		public static int GetCurrentProductCategoryID(QuestionSectionInformation productSelectionSection, ParadigmPlusAppConfig configuratorAppConfig)
		{
			// Returns the ID of the first category node in the section, or 0 when none is selected
			// or categories are off.
			if (configuratorAppConfig.UseRetailProductCategory && productSelectionSection != null)
			{
				foreach (var subQuestion in productSelectionSection.SubQuestions)
				{
					if (subQuestion.TreeNode != null && subQuestion.TreeNode.NodeType == TreeNodeType.ProductCategoryTreeNode)
					{
						return subQuestion.TreeNode.ID;
					}
				}
			}
			return 0;
		}

		public static Dictionary<int, HashSet<int>> GetRestrictToWindowSetsForConfiguredTouchquoteCatalog(MultiBrandDataAccess DataAccessByBrand, AWindowGroup AssessmentWindowGroup, int productId)
		{
			Dictionary<int, HashSet<int>> restrictToWindowSets = new Dictionary<int, HashSet<int>>();
			var dataAccess = DataAccessByBrand.All[AssessmentWindowGroup.DataAccess.CurrentBrandID];
			// Only the assessed group's brand gets its window sets. Every other product selection
			// brand gets an empty set, which blocks it.
			restrictToWindowSets.Add(AssessmentWindowGroup.DataAccess.CurrentBrandID, dataAccess.GetTouchQuoteProductWindowsetFiltering(productId));

			foreach (var brandID in DataAccessByBrand.ProductSelectionBrands.Select(x => x.CurrentBrandID))
			{
				if (!restrictToWindowSets.ContainsKey(brandID))
				{
					restrictToWindowSets.Add(brandID, new HashSet<int>());
				}
			}
			return restrictToWindowSets;
		}

		public static Dictionary<int, HashSet<int>> GetRestrictToWindowSetsPerNomenclature(MultiBrandDataAccess DataAccessByBrand, AWindowGroup AssessmentWindowGroup, bool AddEmptyListForBrandsWithoutAnyWindowSets)
		{
			Dictionary<int, HashSet<int>> restrictToWindowSets = null;
			var nomenclatureSearchResults = BusinessLogicNomenclature.GetNomenclatureSearchResults(DataAccessByBrand,
					AssessmentWindowGroup, -1, false, NomenclatureRoles.ProductSearchNomenclature);
			// Returns null when the search finds nothing, which means no restriction.
			if (nomenclatureSearchResults != null && nomenclatureSearchResults.Count > 0)
			{
				restrictToWindowSets = new Dictionary<int, HashSet<int>>();
				//Gather window set IDs per brand ID
				foreach (var nomenclatureSearchResult in nomenclatureSearchResults)
				{
					int brandID = nomenclatureSearchResult.BrandID;
					HashSet<int> windowsetIDs;
					if (!restrictToWindowSets.TryGetValue(brandID, out windowsetIDs))
					{
						windowsetIDs = new HashSet<int>();
						restrictToWindowSets[brandID] = windowsetIDs;
					}
					windowsetIDs.Add(nomenclatureSearchResult.WindowSetID);
				}

				//Include empty HashSets for all brands that do not have window sets.
				if (AddEmptyListForBrandsWithoutAnyWindowSets)
				{
					foreach (var brandID in DataAccessByBrand.ProductSelectionBrands.Select(x => x.CurrentBrandID))
					{
						if (!restrictToWindowSets.ContainsKey(brandID))
						{
							restrictToWindowSets[brandID] = new HashSet<int>();
						}
					}
				}
			}
			return restrictToWindowSets;
		}

		public static int GetSelectedGuidedProductSelectionLeafNodeID(QuestionSectionInformation productSelectionSection)
		{
			var selectedNode = GetSelectedGuidedProductSelectionLeafNode(productSelectionSection);
			if (selectedNode != null)
			{
				return selectedNode.ID;
			}
			return 0;
		}

		internal static NormalTreeNode GetSelectedGuidedProductSelectionLeafNode(QuestionSectionInformation productSelectionSection)
		{
			if (productSelectionSection != null)
			{
				foreach (var subQuestion in productSelectionSection.SubQuestions)
				{
					if (subQuestion.TreeNode != null && subQuestion.TreeNode.NodeType == TreeNodeType.GuidedProductSelectionGroupingTreeNode)
					{
						return subQuestion.TreeNode as NormalTreeNode;
					}
				}
			}
			return null;
		}

		public static NormalTreeNode GetSelectedSeriesFamilyNode(QuestionSectionInformation productSelectionSection)
		{
			if (productSelectionSection != null)
			{
				foreach (var subQuestion in productSelectionSection.SubQuestions)
				{
					if (subQuestion.TreeNode != null && subQuestion.TreeNode.NodeType == TreeNodeType.SeriesFamilyNode)
					{
						return subQuestion.TreeNode as NormalTreeNode;
					}
				}
			}
			return null;
		}

		public static List<Guid> GetUniqueIdentifiers(TreeNodeList tree)
		{
			// The order is breadth first, with siblings placed right after their node.
			// SetUniqueIdentifiers depends on this same order to match the IDs up.
			List<TreeNode> flattenedTree = GetFlattenedTree(tree);

			List<Guid> identifiers = new List<Guid>(flattenedTree.Count);
			foreach (var node in flattenedTree)
			{
				identifiers.Add(node.UniqueID);
			}

			return identifiers;
		}

		public static void SetUniqueIdentifiers(TreeNodeList tree, List<Guid> identifiers)
		{
			List<TreeNode> flattenedTree = GetFlattenedTree(tree);

			for (var i = 0; i < flattenedTree.Count; ++i)
			{
				// Nodes past the end of the saved list are given new GUIDs. Extra saved IDs are
				// ignored.
				if (i < identifiers.Count)
				{
					flattenedTree[i].UniqueID = identifiers[i];
				}
				else
				{
					flattenedTree[i].UniqueID = Guid.NewGuid();
				}
			}
		}

		private static List<TreeNode> GetFlattenedTree(TreeNodeList tree)
		{
			var breadthFirstAllNodes = new Queue<TreeNode>();
			EnqueueNodesAndSiblings(tree, breadthFirstAllNodes);

			var breadthFirstNoSiblings = new List<TreeNode>();
			while (breadthFirstAllNodes.Count != 0)
			{
				var node = breadthFirstAllNodes.Dequeue();
				breadthFirstNoSiblings.Add(node);

				var normalNode = node as NormalTreeNode;
				if (normalNode != null)
				{
					EnqueueNodesAndSiblings(normalNode.Children, breadthFirstAllNodes);
				}
			}
			return breadthFirstNoSiblings;
		}

		private static void EnqueueNodesAndSiblings(IList nodes, Queue<TreeNode> queue)
		{
			if (nodes != null)
			{
				foreach (TreeNode node in nodes)
				{
					queue.Enqueue(node);
					// A sibling's own children are not enqueued, because only the original node's
					// Children are queued.
					EnqueueNodesAndSiblings(node.Siblings, queue);
				}
			}
		}

		private static void GetBrandMarketingText(QuestionInformation questionInfo, Dictionary<int, IAppDataAccess> allDataAccess, AnswerTag answerTag)
		{
			if (questionInfo == null || answerTag == null || answerTag.TreeNode == null)
			{
				return;
			}

			if (questionInfo.TreeNode != null)
			{
				// Under a product category, a brand answer shows that category's marketing text.
				// Elsewhere it shows the brand's general text, with -1 as the node ID.
				if (questionInfo.TreeNode.NodeType == TreeNodeType.ProductCategoryTreeNode && answerTag.TreeNode.NodeType == TreeNodeType.CatalogGroupingTreeNode)
				{
					answerTag.OriginalMarketingText = allDataAccess[answerTag.TreeNode.BrandID].LoadMarketingTextForNode(questionInfo.TreeNode.ID, InTreeTypes.ProductTree);
				}
				else if (questionInfo.TreeNode.NodeType != TreeNodeType.ProductCategoryTreeNode && answerTag.TreeNode.NodeType == TreeNodeType.CatalogGroupingTreeNode)
				{
					answerTag.OriginalMarketingText = allDataAccess[answerTag.TreeNode.BrandID].LoadMarketingTextForNode(-1, InTreeTypes.ProductTree);
				}
			}
			else if (answerTag.TreeNode.NodeType == TreeNodeType.CatalogGroupingTreeNode)
			{
				answerTag.OriginalMarketingText = allDataAccess[answerTag.TreeNode.BrandID].LoadMarketingTextForNode(-1, InTreeTypes.ProductTree);
			}
		}

		private static bool FilterProductCategoryWindowset(int windowSetID, int brandID, Dictionary<int, IAppDataAccess> allDataAccess, ParadigmPlusAppConfig configuratorAppConfig, int currentCategoryID)
		{
			bool returnValue = true;

			// Non-nomenclature brands without a fixed RetailProductCategory must map the window
			// set to the current category. Every other case is allowed.
			if (brandID >= 0 && !IsNomenclatureBrand(configuratorAppConfig.Brands, brandID) && currentCategoryID > 0 && string.IsNullOrEmpty(allDataAccess[brandID].LoadConfiguratorSettingsValue("RetailProductCategory")))
			{
				returnValue = false;
				Dictionary<int, List<RetailProductCategoryMapping>> oMappings = allDataAccess[brandID].GetRetailProductCategoryMappings();

				if (oMappings.ContainsKey(currentCategoryID) && (from x in oMappings[currentCategoryID] where x.WindowSetID == windowSetID select x).Any())
				{
					returnValue = true;
				}
			}

			return returnValue;
		}

        private string GetBrandDisplayName(int brandID)
        {
            Brand brand = m_oAppConfig.Brands.Find(brandID);

            if (brand != null)
            {
                //We know there is a brand.  We need to check for the brand data access.
                if (m_dctDataAccess.All.ContainsKey(0))
                {
                    return m_dctDataAccess.All[0].TranslateMessage(brand.DisplayName, brandID.ToString(), TranslationTables.BrandInfo, "DisplayName");
                }
                else
                {
                    return brand.DisplayName;
                }
            }
            else
            {
                return "Unknown";
            }
        }

		private NormalTreeNode CreateBrandTreeNode(int BrandID, string DisplayName, TreeNodeList Children, bool useBrandIDAsTreeID)
        {
			NormalTreeNode oTreeNode = new NormalTreeNode();
            oTreeNode.NodeType = TreeNodeType.CatalogGroupingTreeNode;
			// Without useBrandIDAsTreeID, every brand node shares ID -1.
			if (useBrandIDAsTreeID)
			{
			    oTreeNode.ID = BrandID;
			}
			else
			{
			    oTreeNode.ID = -1;
			}
            oTreeNode.BrandID = BrandID;
            oTreeNode.DisplayName = DisplayName;

			//Add Parent
			for(int i = 0; i < Children.Count; i ++)
			{
				Children[i].Parent = oTreeNode;
			}
			
			oTreeNode.Children = new ArrayList(Children);

			//Add Info Link for Brand
			Brand brand = m_oAppConfig.Brands.Find(BrandID);
            // A brand missing from the configuration leaves the node without an info link.
            if (brand != null)
            {
                oTreeNode.AnswerInfoLink.CopyFrom(brand);
            }

			//Image
			oTreeNode.ImageRelativePath = brand == null ? null : brand.ProductTreeImageLocation;

            if (brand != null && m_dctDataAccess.All.ContainsKey(0))
            {
                IAppDataAccess InfoDataAccess = m_dctDataAccess.All[0];
                oTreeNode.AnswerInfoLink.InfoLinkIconURL = InfoDataAccess.TranslateMessage(brand.InfoLinkIconURL, BrandID.ToString(), TranslationTables.BrandInfo, "InfoLinkIconURL");
                oTreeNode.AnswerInfoLink.InfoLinkToolTipMessage = InfoDataAccess.TranslateMessage(brand.InfoLinkToolTipMessage, BrandID.ToString(), TranslationTables.BrandInfo, "InfoLinkToolTipMessage");
                oTreeNode.AnswerInfoLink.InfoLinkURL = InfoDataAccess.TranslateMessage(brand.InfoLinkURL, BrandID.ToString(), TranslationTables.BrandInfo, "InfoLinkURL");
            }

            return oTreeNode;
        }

		private NormalTreeNode CreateSelectBrandsTreeNode(TreeNodeList Children)
		{
			NormalTreeNode oTreeNode = new NormalTreeNode();
			oTreeNode.NodeType = TreeNodeType.ProductCategorySelectionTab;
			// -2 marks the Select A Brand node apart from brand nodes, which use -1 or the brand
			// ID.
			oTreeNode.ID = -2;

			if (string.IsNullOrEmpty(m_oAppConfig.SelectByBrandAnswerName))
			{
				oTreeNode.DisplayName = Strings.SelectABrand;
			}
			else
			{
				oTreeNode.DisplayName = m_oAppConfig.SelectByBrandAnswerName;
			}
			oTreeNode.ImageRelativePath = m_oAppConfig.SelectByBrandAnswerImageFile;

			//Add Parent
			for (int i = 0; i < Children.Count; i++)
			{
				Children[i].Parent = oTreeNode;
			}

			oTreeNode.Children = new ArrayList(Children);

			//Link back to the first 
			oTreeNode.BrandID = m_dctDataAccess.FirstProductSelectionBrandID;

			return oTreeNode;
		}

		private bool DoesMappingExistToGpsNomenclature(NomenclatureVersion version)
		{
			//Use the Effective versions to look for a mapping to the guided product selection versions coming in through the mother version
			foreach (IAppDataAccess dataAccess in m_dctDataAccess.ProductSelectionBrands)
			{
				try
				{
					if (dataAccess.IsNomenclatureBrand)
					{
						continue;
					}
					if (dataAccess.BrandContainsMappingToNomenclatureVersion(version))
					{
						return true;
					}
				}
				catch (System.Exception exc)
				{
					CreateLogger();
					if (m_oDebugLog != null)
					{
						m_oDebugLog.PostMessage(exc);
					}
					// The first error stops the search, and false is returned as if no mapping
					// existed.
					return false;
				}
			}

			return false;
		}

		public static Boolean IsSelectedAnswerGPS(AnswerTag answerTag)
		{
			Boolean returnVal = false;
			// Only the exact type GpsRootNodeData counts; a subclass would not match.
			if (answerTag != null && answerTag.TreeNode is NormalTreeNode && ((NormalTreeNode)answerTag.TreeNode).Tag != null && ((NormalTreeNode)answerTag.TreeNode).Tag.GetType() == typeof(GpsRootNodeData))
			{
				returnVal = true;
			}

			return returnVal;
		}

        /// <summary>
        /// Copies the entries from a nomenclature tree at rootNode
        /// Creates the tree for guided product selection into it
        /// If there are trees of nodes left over, it creates a tree for each leaf node without a sub tree.
        /// Filter the tree for guided product selection, removing any branches with no children and no window sets.
        /// </summary>
        /// <param name="dataAccess"></param>
        /// <param name="rootNode"></param>
        /// <param name="version"></param>
        /// <param name="mainTree"></param>
        internal static void MakeGuidedProductSelectionNodesForTree(MultiBrandDataAccess dataAccess, NormalTreeNode rootNode, NomenclatureVersion version, TreeNodeList mainTree)
		{
			// Adds series family nodes under each GPS leaf. A family goes under a leaf when its
			// mappings cover every answer group on the leaf's path. Branches left with no family
			// are then removed.
			var treeNodesToAnswerIDs = dataAccess.All[rootNode.BrandID].GetTreeNodesToAnswerIDsForVersion(version.VersionBackendName);
			var combinedMappingsNodeIDs = new Dictionary<int, NomenclatureTreeNodeAnswerGroups>();
			var currentAnswerIDs = new List<NomenclatureTreeNodeAnswerGroups>();
			//For going down the all of the combinations and making sure we aren't orphaning an answer.

			var leafNodes = GetLeafNodesFromTree(rootNode, treeNodesToAnswerIDs, currentAnswerIDs, combinedMappingsNodeIDs);

			var sameBrandIDAsRoot = false;

			var oErrors = new StringBuilder();
			foreach (IAppDataAccess dataAccess2 in dataAccess.ProductSelectionBrands)
			{
				try
				{
					if (dataAccess2.IsNomenclatureBrand)
					{
						continue;
					}

					// Only the first brand node of each non-nomenclature brand in mainTree is
					// used.
					foreach(NormalTreeNode node in mainTree.Where(x => x.NodeType == TreeNodeType.CatalogGroupingTreeNode))
					{
						if(node.BrandID == dataAccess2.CurrentBrandID)
						{
							List<GpsWindowSetMapping> mappings = dataAccess2.GetGuidedProductSelectionMappingsForVersion(version);
							if (mappings.Count == 0)
							{
								// A brand with no mappings for the version is skipped.
								break;
							}


							//Add All the mappings to each leaf.
							foreach (var leaf in leafNodes)
							{
								var productTreeNodeIDsForSeriesFamily = new Dictionary<int, HashSet<int>>();

								//Windowset IDs need to be save off for when we sync to the main catalog product tree.  That way,
								//we have the possibilities for window sets in the tree that might not actually work due to filtering neighboring window sets.
								var windowSetsForSeriesFamily = new Dictionary<int, HashSet<int>>();

								foreach (var mapping in mappings)
								{
									if (IsMappingForLeafNode(combinedMappingsNodeIDs[leaf.ID], mapping))
									{
										HashSet<int> oProducts;
										if (!productTreeNodeIDsForSeriesFamily.TryGetValue(mapping.SeriesFamilyID, out oProducts))
										{
											oProducts = new HashSet<int>();
											productTreeNodeIDsForSeriesFamily.Add(mapping.SeriesFamilyID, oProducts);
										}
										oProducts.Add(mapping.BrandProductTreeNodeID);

										HashSet<int> oWindowSets;
										if (!windowSetsForSeriesFamily.TryGetValue(mapping.SeriesFamilyID, out oWindowSets))
										{
											oWindowSets = new HashSet<int>();
											windowSetsForSeriesFamily.Add(mapping.SeriesFamilyID, oWindowSets);
										}
										oWindowSets.Add(mapping.WindowSetID);
									}
								}

								foreach (var kvp in productTreeNodeIDsForSeriesFamily)
								{
									int nSeriesFamilyID = kvp.Key;
									var treeNodeIDs = kvp.Value;

									var normalTreeNode = node.Clone(treeNodeIDs);
									// A mapping to tree ID 0 keeps the brand clone even when no
									// child passed the filter.
									if (normalTreeNode.Children != null && normalTreeNode.Children.Count > 0 || treeNodeIDs.Contains(0)) //The second check should be redundant if windowset checking
																										  //didn't fail.
									{
										normalTreeNode.NodeType = TreeNodeType.SeriesFamilyNode;
										var family = dataAccess2.GetSeriesFamily(nSeriesFamilyID);
										normalTreeNode.DisplayName = family.DisplayName;
										normalTreeNode.ImageRelativePath = family.ImagePath;
										normalTreeNode.Tag = new GpsSeriesFamilyNodeData
										                     	{
										                     		SeriesFamilyID = nSeriesFamilyID,
										                     		SeriesFamilyBackendName = family.BackendName,
										                     		WindowSetIDs = windowSetsForSeriesFamily[nSeriesFamilyID],
										                     	};
										normalTreeNode.Parent = leaf;
										if (leaf.Children == null)
										{
											leaf.Children = new ArrayList();
										}
										leaf.Children.Add(normalTreeNode);
									}
								}
							}

							break;
						}
					}

					// True once any brand finished without throwing, even if it added nothing. An
					// exception is raised only when every brand failed.
					sameBrandIDAsRoot = true;
                }
				catch (System.Exception oException)
                {
                    oErrors.AppendLine(string.Format("Brand {0}: ", dataAccess2.CurrentBrandID.ToString()) + ConfiguratorUtilities.FindMessageIgnoringTargetInvocations(oException));
                }
            }

			if (!sameBrandIDAsRoot && oErrors.Length > 0)
			{
                throw new System.Exception("The following errors have occurred: " + System.Environment.NewLine + oErrors.ToString());
            }

			FilterGuidedProductSelectionTree(rootNode);
		}

		public static bool IsMappingForLeafNode(NomenclatureTreeNodeAnswerGroups combinedMappingsForLeafNode, GpsWindowSetMapping mapping)
		{
			// A leaf with no answer groups never matches. Otherwise each group must share at least
			// one answer with the mapping.
			if (combinedMappingsForLeafNode.Count == 0)
			{
				return false;
			}

			bool everythingMappedAtLeafNode = true;

			foreach (var leafNodeAnswerGroup in combinedMappingsForLeafNode)
			{
				bool foundSingleMapping = false;
				foreach (Guid mappedAnswer in leafNodeAnswerGroup)
				{
					if (mapping.AnswerIDs.Contains(mappedAnswer))
					{
						foundSingleMapping = true;
						break;
					}
				}
				if (!foundSingleMapping)
				{
					everythingMappedAtLeafNode = false;
					break;
				}
			}

			return everythingMappedAtLeafNode;
		}

		private static void FilterGuidedProductSelectionTree(NormalTreeNode node)
		{
			if (node.Children != null)
			{
				for (int i = node.Children.Count - 1; i >= 0; i--)
				{
					var child = node.Children[i] as NormalTreeNode;
					// Series family nodes are kept as they are. Any other node left without
					// children after filtering is removed.
					if (child.NodeType != TreeNodeType.SeriesFamilyNode)
					{
						FilterGuidedProductSelectionTree(child);
					}
					if (child.NodeType != TreeNodeType.SeriesFamilyNode && (child.Children == null || child.Children.Count == 0))
					{
                        node.Children.RemoveAt(i);
                    }
				}
			}
		}

		private static List<NormalTreeNode> GetLeafNodesFromTree(NormalTreeNode node, Dictionary<int, NomenclatureTreeNodeAnswerGroups> treeNodesToAnswerGroups, List<NomenclatureTreeNodeAnswerGroups> currentAnswerGroups, Dictionary<int, NomenclatureTreeNodeAnswerGroups> combinedLeafNodeMappings)
		{
			var addedAnswers = false;
			// Answer groups are collected along the path as a stack, and popped again when leaving
			// this node.
			if(treeNodesToAnswerGroups.ContainsKey(node.ID))
			{
				currentAnswerGroups.Add(treeNodesToAnswerGroups[node.ID]);
				addedAnswers = true;
				
			}
			List<NormalTreeNode> returnList = new List<NormalTreeNode>();
			if (node.Children == null || node.Children.Count == 0)
			{
				//node is a leaf
				node.NodeType = TreeNodeType.GuidedProductSelectionGroupingTreeNode;
				if(currentAnswerGroups.Count > 0)
				{
					var combined = new NomenclatureTreeNodeAnswerGroups();
					foreach(var answerGroup in currentAnswerGroups)
					{
						combined.AddRange(answerGroup);
					}
					// Add throws on a duplicate ID, so a leaf ID may appear only once in the tree.
					combinedLeafNodeMappings.Add(node.ID, combined);
					returnList.Add(node);
				}
				
				
			}
			else
			{
				foreach(var child in node.Children)
				{
					returnList.AddRange(GetLeafNodesFromTree(child as NormalTreeNode, treeNodesToAnswerGroups, currentAnswerGroups, combinedLeafNodeMappings));
				}
			}

			if(addedAnswers)
			{
				currentAnswerGroups.RemoveAt(currentAnswerGroups.Count - 1);
			}

			return returnList;
		}


		#endregion

		private void CreateLogger()
		{

			try
			{
				// The log is created once. After one failure it is never tried again, and logging
				// is skipped silently.
				if (m_CenterpointAppObject != null && m_oDebugLog == null && !m_bLogCreationFailed)
				{
					m_oDebugLog = new LogUtility(
						m_CenterpointAppObject.AppPath, "ConfiguratorBusinessLogic.log", true, 14);
				}
			}
			catch
			{
				//Log utility fails when TFS isn't built, and we keep trying and wasting time.
				m_bLogCreationFailed = true;
			}
		}
	}
}
