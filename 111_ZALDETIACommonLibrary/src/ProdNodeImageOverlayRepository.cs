/*
 * Keeps one process-wide list of product node overlay records and looks up the overlay image file
 * for a brand, node id and node type. The list is filled once through a caller-supplied loader,
 * which merges overlays into any record already held for the same key, or from XML produced by
 * GetSerialization, which adds records without that merge. A lookup takes the first record
 * matching the key and then that record's first valid overlay. The single instance is created on
 * first access of Instance through the nested holder class.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace ZALDETIA.CommonLibrary
{
    public sealed class ProdNodeImageOverlayRepository
    {
        #region Serialization Strings

        #region Root Level Constants
        //Serialization Block
        private const string ProdNodeImageOverlayRepository_Serialization = "ProdNodeImageOverlayRepository";
        //Serialization Block
        #endregion

        #endregion

        private readonly IList<ProdNodeImageOverlay> m_lProductNodeBanners = new List<ProdNodeImageOverlay>();

        /// <summary>
        /// Guards only the one-time loader run; the other members read and change the list without
        /// taking this lock.
        /// </summary>
        private readonly object m_oDataAccessLock = new object();
        
        private ProdNodeImageOverlayRepository()
        {
        }

        public static ProdNodeImageOverlayRepository Instance
        {
            get { return Nested.instance; }
        }

        public IList<ProdNodeImageOverlay> ProductNodeBanners
        {
            // Returns the internal list itself, not a copy, so callers adding to it bypass the
            // duplicate-key handling in AddProductNodeImageOverlay.
            get
            {
                return m_lProductNodeBanners;
            }
        }
		
		/// <summary>
        /// Gets the brand ids from the given list that are not yet loaded in the repository
        /// </summary>
        /// <param name="accessibleBrandIds">the accessible brand ids</param>    
        /// <returns>brand ids that still have to be loaded</returns>
        public IEnumerable<int> GetBrandsToLoad(List<int> accessibleBrandIds)
        {
            IEnumerable<int> loadedBrandIds =
                m_lProductNodeBanners.Select(banner => banner.BrandId).Distinct();
            
            // Except yields a distinct set difference and is evaluated lazily. With accessible ids
            // 1, 2, 2, 3 and loaded brand 2, enumeration yields 1 and 3, based on the list
            // contents at the moment the result is enumerated.
            return accessibleBrandIds.Except(loadedBrandIds);
        }

        public bool IsDataLoaded
        {
            // True once any record is held, whatever the loader flag says; a loader that yields
            // nothing leaves this false even though the loader will not run again.
            get { return Instance.ProductNodeBanners.Any(); }
        }

        public string GetProductNodeImageOverlayFileName(int brandId, int productTreeNodeId, InTreeTypes nodeType)
        {
            // Returns an empty string both when no record matches the key and when the record has
            // no valid overlay, so the result alone does not tell those cases apart.
            ProdNodeImageOverlay productNodeImageOverlay = GetProductNodeBanner(brandId, productTreeNodeId, nodeType);

            if (productNodeImageOverlay == null)
            {
                return string.Empty;
            }

            IImageOverlay overlayImage = productNodeImageOverlay.GetOverlayImage();
            if (overlayImage == null)
            {
                return string.Empty;
            }

            return overlayImage.ImageFileName;
        }

        public ProdNodeImageOverlay GetProductNodeBanner(int brandId, int productTreeNodeId, InTreeTypes nodeType)
        {
            if (!m_lProductNodeBanners.Any())
            {
                return null;
            }

            // The first record matching all three key parts wins. Duplicate keys can only arise
            // through ProductNodeBanners or LoadSerialization, which skip the key check.
            return m_lProductNodeBanners.FirstOrDefault(
                mLProductNodeBanner =>
                mLProductNodeBanner.BrandId.Equals(brandId) &&
                mLProductNodeBanner.ProductTreeNodeId.Equals(productTreeNodeId) &&
                mLProductNodeBanner.NodeType.Equals(nodeType));
        }

        /// <summary>
        /// Set only after the loader's whole sequence has been consumed. A loader that throws
        /// leaves it false, so the next call runs the loader again and merges into the records
        /// added before the failure.
        /// </summary>
        private bool IsDataAccessCompleted { get; set; }

        public void LoadProductNodeImageOverlayDataIfRequired(Func<string, IEnumerable<ProdNodeImageOverlay>> dataLoader)
        {
            PreConditionHelper.ArgumentIsNull(dataLoader, "dataLoader");

            lock (m_oDataAccessLock)
            {
                if (IsDataAccessCompleted)
                {
                    return;
                }

                // The loader is called with an empty string and its results are added with merging
                // on, so records sharing a key end up as one record holding the combined overlays,
                // filtered by AppendImageOverlays.
                foreach (ProdNodeImageOverlay productNodeImageOverlay in dataLoader(string.Empty))
                {
                    AddProductNodeImageOverlay(productNodeImageOverlay, true);
                }
                
                IsDataAccessCompleted = true;
            }
        }

        /// <summary>
        /// Adds the item of product node image overlay to the sigleton repository using the specified formats:
        /// 
        /// productTreeImage.BrandId = BrandID of Product Tree being accessed
        /// productTreeImage.ProductTreeNodeId = ProductTreeNodeId of current node from BroswerState.CurrentNodeID
        /// productTreeImage.NodeType = NodeType of current node from BroswerState.CurrentNodeType
        /// productTreeImage.ImageOverlays = List<ImageOverlay> of available image overlay, 
        /// ImageOverlay.Imagepath = URL Path 
        /// ImageOverlay.ImageStartDate = StartDate of the current date
        /// ImageOverlay.ImageEndDate = EndDate of the current date  
        /// </summary>
        /// <param name="productTreeImageOverlayToAdd">product tree node image overlay</param>
        /// <param name="appendImageOverlay">True appended the image overlays. False throws DuplicateProductNodeException when the overlay exists!</param>
        private void AddProductNodeImageOverlay(ProdNodeImageOverlay productTreeImageOverlayToAdd, bool appendImageOverlay)
        {
            if (productTreeImageOverlayToAdd == null)
            {
                throw new ArgumentNullException("productTreeImageOverlayToAdd");
            }

            ProdNodeImageOverlay existingNode;
            if (DoesProductNodeImageOverlayExist(productTreeImageOverlayToAdd, out existingNode))
            {
                if (appendImageOverlay)
                {
                    existingNode.AppendImageOverlays(productTreeImageOverlayToAdd.ImageOverlays);
                    return;
                }

                throw new DuplicateProductNodeException();
            }

            m_lProductNodeBanners.Add(productTreeImageOverlayToAdd);
        }

        public void RemoveProductNodeImageOverlay(ProdNodeImageOverlay productNodeBannerToRemove)
        {
            if (productNodeBannerToRemove == null)
            {
                throw new ArgumentNullException("productNodeBannerToRemove");
            }

            // The key check passes for any record with the same brand, node and type, but
            // List.Remove removes only an entry equal to the argument. ProdNodeImageOverlay does
            // not override Equals, so that means the very instance held in the list.
            if (DoesProductNodeImageOverlayExist(productNodeBannerToRemove))
            {
                m_lProductNodeBanners.Remove(productNodeBannerToRemove);
            }
        }

        private bool DoesProductNodeImageOverlayExist(ProdNodeImageOverlay productNodeBannerToCheck)
        {
            ProdNodeImageOverlay existingNode;
            return DoesProductNodeImageOverlayExist(productNodeBannerToCheck, out existingNode);
        }

        private bool DoesProductNodeImageOverlayExist(ProdNodeImageOverlay productNodeBannerToCheck, out ProdNodeImageOverlay existingNode)
        {
            // Finds the record by its key, so existingNode may be a different instance from the
            // one being checked.
            existingNode = GetProductNodeBanner(productNodeBannerToCheck.BrandId,
                                                productNodeBannerToCheck.ProductTreeNodeId,
                                                productNodeBannerToCheck.NodeType);

            return existingNode != null;
        }

        public string GetSerialization()
        {
            XElement fullSerialization = new XElement(ProdNodeImageOverlayRepository_Serialization);

            foreach (ProdNodeImageOverlay productNodeImageOverlay in m_lProductNodeBanners)
            {
                // Each record's XML string is parsed back into an element so that it nests under
                // the repository root; an empty repository yields a root with no children.
                fullSerialization.Add(XElement.Parse(productNodeImageOverlay.GetSerialization()));
            }

            XDocument doc = new XDocument(fullSerialization);
            return doc.ToString();
        }

        public bool LoadSerialization(string dataToDeserialize)
        {
            if (string.IsNullOrEmpty(dataToDeserialize))
            {
                throw new ArgumentNullException("dataToDeserialize");
            }

            // Malformed XML makes XDocument.Parse throw rather than return false.
            XDocument singletonRepositoryXmlDoc = XDocument.Parse(dataToDeserialize);

            return LoadSerialization(singletonRepositoryXmlDoc);
        }

        private bool LoadSerialization(XDocument dataToDeserialize)
        {
            XElement repositoryNode = dataToDeserialize.Element(ProdNodeImageOverlayRepository_Serialization);

            if (repositoryNode == null)
            {
                return false;
            }

            // Every child element is read as a record whatever its name and is appended to the
            // current list, without clearing it or checking keys. When a record fails, the records
            // read before it stay in the list. This path does not set the loader flag.
            foreach (XElement productNode in repositoryNode.Elements())
            {
                ProdNodeImageOverlay productNodeImageOverlay = new ProdNodeImageOverlay();

                if (!productNodeImageOverlay.LoadSerialization(productNode))
                {
                    return false;
                }

                m_lProductNodeBanners.Add(productNodeImageOverlay);
            }
            
            return true;
        }

        private class Nested
        {
            internal static readonly ProdNodeImageOverlayRepository instance;

            /// <summary>
            /// With an explicit static constructor the instance is built when Instance is first
            /// read, and the runtime's type initialisation runs it once even under concurrent first
            /// access.
            /// </summary>
            static Nested()
            {
                instance = new ProdNodeImageOverlayRepository();
            }
        }
    }

    class DuplicateProductNodeException : Exception
    {
        public DuplicateProductNodeException()
        {
        }

        public DuplicateProductNodeException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Uses the record's ToString text as the exception message.
        /// </summary>
        public DuplicateProductNodeException(ProdNodeImageOverlay productTreeNodeImageOverlay, Exception innerException)
            : this(productTreeNodeImageOverlay.ToString(), innerException)
        {
        }

        public DuplicateProductNodeException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
