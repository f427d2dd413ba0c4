/*
 * Models the overlay images attached to one product tree node, keyed by brand id, node id and node
 * type, and round-trips them through XML. The overlays sit in a list that the add, append and
 * remove methods change in place, and GetOverlayImage picks the first overlay that reports itself
 * valid. GetSerialization writes a root element with the key as attributes and one child per
 * overlay. LoadSerialization reads that same shape back and resets the list first. The
 * parameterless constructor leaves ImageOverlays null, so on that path LoadSerialization must run
 * before any other member touches the list.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using CommonLibraryResources;


namespace ZALDETIA.CommonLibrary
{
    public class ProdNodeImageOverlay
    {
        #region Serialization Strings

        #region Root Level Constants
        //Serialization Block
        private const string ProdNodeImageOverlay_Serialization = "ProdNodeImageOverlay";
        //Serialization Block
        //Attribute Name
        private const string BrandId_Serialization = "BrandId";
        //Attribute Name
        private const string NodeType_Serialization = "NodeType";
        //Attribute Name
        private const string ProductTreeNodeId_Serialization = "ProductTreeNodeId";

        #endregion

        //Element Level Constants
        private const string ImageOverlay_Serialization = "ImageOverlay";
        private const string ImageFileLocation_Serialization = "ImageFileLocation";
        private const string StartDate_Serialization = "StartDate";
        private const string EndDate_Serialization = "EndDate";

        #endregion

        public int BrandId { get; private set; }

        public int ProductTreeNodeId { get; private set; }

        public InTreeTypes NodeType { get; private set; }

        public List<IImageOverlay> ImageOverlays { get; private set; }

        public ProdNodeImageOverlay()
        {
        }

        public ProdNodeImageOverlay(int brandId, int productTreeNodeId, InTreeTypes nodeType,
                                    IEnumerable<IImageOverlay> imageOverlays)
        {
            // Only the brand id is range checked; a negative ProductTreeNodeId is accepted as
            // given.
            if (brandId < 0)
            {
                throw new ArgumentOutOfRangeException("brandId cannot be less than zero.");
            }

            if (imageOverlays == null)
            {
                throw new ArgumentNullException("imageOverlays");
            }

            BrandId = brandId;
            ProductTreeNodeId = productTreeNodeId;
            // The overlays go into a new list, so later changes to the caller's sequence do not
            // reach this node.
            ImageOverlays = imageOverlays.ToList();

            NodeType = nodeType;
        }

        /// <summary>
        /// Scans in list order, so when several overlays are valid the earliest added one wins;
        /// returns null when none is valid or the list is empty.
        /// </summary>
        public IImageOverlay GetOverlayImage()
        {
            return ImageOverlays.FirstOrDefault(obj => obj.IsValid());
        }

        public void AddImageOverlay(IImageOverlay imageOverlayToAdd)
        {
            if (imageOverlayToAdd == null)
            {
                throw new ArgumentNullException("imageOverlayToAdd");
            }

            ImageOverlays.Add(imageOverlayToAdd);
        }

        public void AddImageOverlays(IEnumerable<IImageOverlay> imageOverlaysToAdd)
        {
            if (imageOverlaysToAdd == null)
            {
                throw new ArgumentNullException("imageOverlaysToAdd");
            }

            // Reuses the sequence when it is already a list so that it is not enumerated twice.
            // Each element then goes through AddImageOverlay, so a null element throws after the
            // elements before it have already been added.
            IList<IImageOverlay> images = imageOverlaysToAdd as IList<IImageOverlay> ?? imageOverlaysToAdd.ToList();
            if (images.Any())
            {
                images.ToList().ForEach(AddImageOverlay);
            }
        }

        /// <summary>
        /// Adds only overlays whose file name, start and end do not all match an overlay already
        /// held. Incoming items are compared with the list as it stood, not with each other, so two
        /// identical incoming items are both added. Example: with ("a.png", 1 May, 31 May) held,
        /// appending that triple plus ("b.png", 1 May, 31 May) adds only b.png.
        /// </summary>
        public void AppendImageOverlays(IEnumerable<IImageOverlay> imageOverlaysToAddToAppend)
        {
            if (imageOverlaysToAddToAppend == null)
            {
                throw new ArgumentNullException("imageOverlaysToAddToAppend");
            }

            var overlaysToAdd = new List<IImageOverlay>();
            foreach (var imageOverlayToAppend in imageOverlaysToAddToAppend)
            {
                bool isFiltered = ImageOverlays.Any(obj => obj.ImageFileName.Equals(imageOverlayToAppend.ImageFileName) &&
                                                           obj.StartDateTime.Equals(imageOverlayToAppend.StartDateTime) &&
                                                           obj.EndDateTime.Equals(imageOverlayToAppend.EndDateTime));
                if (!isFiltered)
                {
                    overlaysToAdd.Add(imageOverlayToAppend);
                }
            }

            if (overlaysToAdd.Any())
            {
                AddImageOverlays(overlaysToAdd);
            }
        }

        public void RemoveImageOverlay(IImageOverlay imageOverlayToRemove)
        {
            if (imageOverlayToRemove == null)
            {
                throw new ArgumentNullException("imageOverlayToRemove");
            }

            if (!ImageOverlays.Any())
            {
                return;
            }

            // Both the check and List.Remove compare with Equals, and Remove takes out only the
            // first matching entry.
            if (ImageOverlays.Any(obj => obj.Equals(imageOverlayToRemove)))
            {
                ImageOverlays.Remove(imageOverlayToRemove);
            }
        }

        public override string ToString()
        {
            return string.Format(CultureInfo.CurrentCulture, Strings.ProductNodeImageOverlayToString, BrandId, ProductTreeNodeId, NodeType);
        }

        public string GetSerialization()
        {
            XElement wholeImagerOverlayNode = new XElement(ProdNodeImageOverlay_Serialization);

            wholeImagerOverlayNode.Add(new XAttribute(BrandId_Serialization, BrandId));
            wholeImagerOverlayNode.Add(new XAttribute(ProductTreeNodeId_Serialization, ProductTreeNodeId));
            // The enum is written as its member name, which LoadSerialization parses back
            // case-insensitively.
            wholeImagerOverlayNode.Add(new XAttribute(NodeType_Serialization, NodeType));

            foreach (IImageOverlay imageOverlay in ImageOverlays)
            {
                XElement imageOverlayNode = new XElement(ImageOverlay_Serialization);
                imageOverlayNode.Add(new XAttribute(ImageFileLocation_Serialization, imageOverlay.ImageFileName));
                // Dates use the invariant culture so LoadSerialization, which parses with the same
                // culture, can read them back. That format stops at whole seconds, so any fraction
                // of a second is lost on a round trip.
                imageOverlayNode.Add(new XAttribute(StartDate_Serialization, imageOverlay.StartDateTime.ToString(CultureInfo.InvariantCulture)));
                imageOverlayNode.Add(new XAttribute(EndDate_Serialization, imageOverlay.EndDateTime.ToString(CultureInfo.InvariantCulture)));
                //NOTE: Image name and description are not considered
                wholeImagerOverlayNode.Add(imageOverlayNode);
            }

            XDocument doc = new XDocument(wholeImagerOverlayNode);
            return doc.ToString();
        }

        public bool LoadSerialization(XElement elementToLoad)
        {
            if (elementToLoad == null)
            {
                throw new ArgumentNullException("elementToload");
            }

            // The list is replaced before any attribute is read. A false return therefore leaves
            // the node with whatever was loaded up to the failing step, including a changed
            // BrandId or a partial overlay list.
            ImageOverlays = new List<IImageOverlay>();

            int parsedInt;
            if (!int.TryParse(elementToLoad.Attribute(BrandId_Serialization).Value, out parsedInt))
            {
                return false;
            }
            BrandId = parsedInt;

            if (!int.TryParse(elementToLoad.Attribute(ProductTreeNodeId_Serialization).Value, out parsedInt))
            {
                return false;
            }
            ProductTreeNodeId = parsedInt;
            bool ignoreCase = true;
            // Unlike the integer attributes, a NodeType text that is neither a member name nor a
            // number makes Enum.Parse throw instead of returning false.
            NodeType = (InTreeTypes) Enum.Parse(typeof (InTreeTypes), elementToLoad.Attribute(NodeType_Serialization).Value, ignoreCase);

            // Each overlay needs parseable start and end dates and a non-empty file location; the
            // first overlay that fails any of these ends the load with false.
            foreach (XElement imageNode in elementToLoad.Elements(ImageOverlay_Serialization))
            {
                string dateTimeSerialized = imageNode.Attribute(StartDate_Serialization).Value;
                DateTime startDateTime;
                if (!DateTime.TryParse(dateTimeSerialized, CultureInfo.InvariantCulture, DateTimeStyles.None, out startDateTime))
                {
                    return false;
                }

                dateTimeSerialized = imageNode.Attribute(EndDate_Serialization).Value;
                DateTime endDateTime;
                if (!DateTime.TryParse(dateTimeSerialized, CultureInfo.InvariantCulture, DateTimeStyles.None, out endDateTime))
                {
                    return false;
                }

                string fileName = imageNode.Attribute(ImageFileLocation_Serialization).Value;

                if (string.IsNullOrEmpty(fileName))
                {
                    return false;
                }

                // Loaded overlays are always rebuilt as ImageOverlay, whatever IImageOverlay type
                // was serialized.
                ImageOverlays.Add(new ImageOverlay(fileName, startDateTime, endDateTime));
            }

            return true;
        }
    }
}
