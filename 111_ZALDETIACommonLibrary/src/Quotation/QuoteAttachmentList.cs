/*
 * Manages a quote's collection of attachments and supplies helpers that build them.
 * QuoteAttachmentList gives the base binary list its version and item type, clones with optional
 * filtering of internal-only items, and merges an incoming list into the one it tracks. It also
 * prunes attachments whose line is gone and rewrites line links when a quote is copied.
 * QuoteAttachmentHelper creates new attachments with zipped data, a hash and a thumbnail. It also
 * walks a line-item tree to build the original-to-new ID map that ResetFieldsForCopy takes.
 */
using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using WeltaRia.WebCommon;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuoteAttachmentList : WELLERIABinarySerializationList<QuoteAttachmentBase>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return (typeof(QuoteAttachmentBase)); }
        }

        /// <summary>
        /// Copies items through QuoteAttachmentBase.Clone. With skipInternalOnly true, attachments
        /// scoped InternalOnly are left out of the result.
        /// </summary>
        public QuoteAttachmentList Clone(bool skipInternalOnly = false)
        {
			QuoteAttachmentList oList = new QuoteAttachmentList();
			foreach (QuoteAttachmentBase oQuoteAttachmentListItem in this)
            {
                if (skipInternalOnly == false ||
                    oQuoteAttachmentListItem.AccessScope != QuoteAttachmentAccessScope.InternalOnly)
                {
                    oList.Add(oQuoteAttachmentListItem.Clone());
                }
			}

			return oList;
        }

        /// <summary>
        /// Replaces this list's contents with the incoming list, optionally keeping internal-only
        /// attachments that the incoming list dropped. A matching ID takes the incoming object
        /// itself rather than merging fields. Example: this holds A (InternalOnly) and B, and
        /// incoming holds B' and C. With keepMissingInternalOnlyAttachments true the result is A,
        /// B', C; with false it is B', C. Duplicate AttachmentIDs in either list make ToDictionary
        /// throw before anything changes.
        /// </summary>
        public void ApplyChanges(QuoteAttachmentList incomingList, bool keepMissingInternalOnlyAttachments = false)
        {
            var previousAttachmentLookup = this.ToDictionary(att => att.AttachmentID);
            var incomingAttachmentsLookup = incomingList.ToDictionary(att => att.AttachmentID);

            // first pass - remove any of the original attachments that were removed from the IncomingList
            var previousAttachmentIDs = previousAttachmentLookup.Keys.ToList();
            foreach (var previousAttachmentID in previousAttachmentIDs)
            {
                if (incomingAttachmentsLookup.ContainsKey(previousAttachmentID) == true)
                {
                    // just update it from the incoming list, in case anything changed
                    previousAttachmentLookup[previousAttachmentID] = incomingAttachmentsLookup[previousAttachmentID];
                }
                else
                {
                    // the client/frontend thinks this was removed, so we should remove it from the
                    // collection that we've been tracking on the server.
                    if (keepMissingInternalOnlyAttachments == false ||
                       previousAttachmentLookup[previousAttachmentID].AccessScope != QuoteAttachmentAccessScope.InternalOnly)
                    {
                        previousAttachmentLookup.Remove(previousAttachmentID);
                    }
                }
            }

            // second pass - add any incoming attachments (as is)
            foreach (var incomingAttachmentID in incomingAttachmentsLookup.Keys)
            {
                if (previousAttachmentLookup.ContainsKey(incomingAttachmentID) == false)
                {
                    // this is a brand new attachment
                    previousAttachmentLookup.Add(incomingAttachmentID, incomingAttachmentsLookup[incomingAttachmentID]);
                }
            }

            // Rebuilding from the dictionary values leaves the list holding exactly the kept and
            // the new attachments.
            this.Clear();
            this.AddRange(previousAttachmentLookup.Values);
        }

        public void ClearDirtyBits()
        {
            // Set all the dirty flags to false
            foreach (var att in this)
            {
                att.Dirty = false;
            }
        }

        /// <summary>
        /// Removes attachments linked to a line whose ID is absent from lines. LineItemMasterID is
        /// checked first, and LineID only when LineItemMasterID is empty; attachments with neither
        /// set stay. A null argument removes nothing, while an empty list removes every line-linked
        /// attachment.
        /// </summary>
        public void RemoveLineAttachmentsNotInList(List<Guid> lines)
        {
            if (lines == null)
            {
                return;
            }

            // Removal waits for a second loop because removing from the list while enumerating it
            // throws InvalidOperationException.
            List<QuoteAttachmentBase> itemsToRemove = new List<QuoteAttachmentBase>();
            foreach (var att in this)
            {
                // find records whose line is not in the Guid list
                if (att.LineItemMasterID != Guid.Empty)
                {
                    if (!lines.Contains(att.LineItemMasterID))
                    {
                        itemsToRemove.Add(att);
                    }
                }
                else if (att.LineID != Guid.Empty)
                {
                    if (!lines.Contains(att.LineID))
                    {
                        itemsToRemove.Add(att);
                    }
                }
            }
            // remove the records
            foreach (var att in itemsToRemove)
            {
                Remove(att);
            }
        }

        /// <summary>
        /// Maps each attachment's old line to its new one through originalIDs, trying LineID before
        /// LineItemMasterID, then calls the item's ResetFieldsForCopy. When neither key is found,
        /// Guid.Empty is passed, so the line link that the item rewrites becomes empty.
        /// </summary>
        public void ResetFieldsForCopy(Guid newQuoteID, Dictionary<Guid, Guid> originalIDs)
        {
            foreach (var att in this)
            {
                Guid newValue = Guid.Empty;
                if (originalIDs.ContainsKey(att.LineID))
                {
                    newValue = originalIDs[att.LineID];
                }
                else if (originalIDs.ContainsKey(att.LineItemMasterID))
                {
                    newValue = originalIDs[att.LineItemMasterID];
                }

                att.ResetFieldsForCopy(newQuoteID, newValue);
            }
        }

        /// <summary>
        /// Wraps every attachment's element in a QuoteAttachments element on the caller's writer,
        /// passing both flags unchanged to each item.
        /// </summary>
        public void GetSerialization(bool IgnoreAttachmentData, bool SaveToServer, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteAttachments");

            foreach (QuoteAttachmentBase att in this)
            {
                att.GetSerialization(IgnoreAttachmentData, SaveToServer, myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement(); // QuoteAttachments

        }

        /// <summary>
        /// Each child of oNode is loaded as a new attachment and appended, so items already in the
        /// list are kept.
        /// </summary>
        public void LoadSerialization(XmlNode oNode)
        {
            foreach (XmlNode childnode in oNode.ChildNodes)
            {
                QuoteAttachmentBase newAtt = new QuoteAttachmentBase();
                newAtt.LoadSerialization(childnode);
                this.Add(newAtt);
            }
        }
    }

    public static class QuoteAttachmentHelper
    {
        /// <summary>
        /// Builds a new dirty attachment with a fresh AttachmentID. AttachmentData holds the zipped
        /// form of the input, and the hash is computed over those zipped bytes. The thumbnail is
        /// made from the unzipped bytes. A null lineItemMasterId leaves the attachment at quote
        /// level, and creationDate defaults to local now.
        /// </summary>
        public static QuoteAttachmentBase ConstructQuoteAttachment(Guid quoteId, Guid? lineItemMasterId, string attachmentName, string description,
                                                                    byte[] unzippedAttachmentData, QuoteAttachmentSource attachmentSource, QuoteAttachmentType attachmentType = QuoteAttachmentType.unknown,
                                                                    DateTime? creationDate = null, QuoteAttachmentAccessScope accessScope = QuoteAttachmentAccessScope.Any)
        {
            var att = new QuoteAttachmentBase();
            att.QuoteID = quoteId;
            if (lineItemMasterId != null)
            {
                att.LineItemMasterID = (Guid)lineItemMasterId;
            }
            att.AttachmentID = System.Guid.NewGuid();
            att.AttachmentFileName = attachmentName;
            att.Description = description;
            att.AttachmentData = Zip.ZipData(unzippedAttachmentData);
            att.AttachmentHashCode = WebCommon.GetHashCodeHex(att.AttachmentData);
            att.AttachmentCreatedDate = creationDate ?? DateTime.Now;
            att.Dirty = true;
            att.AttachmentSource = attachmentSource;
            att.AttachmentType = attachmentType;
			if (attachmentType == QuoteAttachmentType.Photo || attachmentType == QuoteAttachmentType.unknown)
			{
                // A thumbnail is attempted only for Photo or unknown types. Any failure, such as
                // data that is not an image, is swallowed and leaves Thumbnail null.
                try { att.Thumbnail = GenerateThumbnailImage(unzippedAttachmentData); } catch { }
			}
            
            att.ShowInReports = false;
            att.AccessScope = accessScope;
            return att;
        }

        public const int FILE_NAME_LENGTH_LIMIT = 100;

        /// <summary>
        /// Scales the image so its longer side is 64 pixels, keeps the proportions, rounds the
        /// shorter side, and returns the result as GIF bytes. Null input returns null. Example:
        /// 640x480 gives 64x48, and 100x300 gives 21x64 because 100/300*64 is about 21.3.
        /// </summary>
        public static byte[] GenerateThumbnailImage(byte[] fullImage)
        {
            if (fullImage == null)
            {
                return null;
            }
            MemoryStream myStream = new MemoryStream();
            myStream.Write(fullImage, 0, fullImage.Length);
            myStream.Position = 0;
            // Throws when the bytes are not a readable image.
            Image imageFromStream = Image.FromStream(myStream);

            int oldWidth = imageFromStream.Width;
            int oldHeight = imageFromStream.Height;
            const int cMax = 64; // the maximum allowed dimension
            int newWidth, newHeight;
            if (oldWidth == oldHeight)
            {
                newWidth = cMax;
                newHeight = cMax;
            }
            else if (oldWidth > oldHeight)
            {
                newWidth = cMax;
                newHeight = Convert.ToInt32(((double)oldHeight / oldWidth) * cMax);
            }
            else
            {
                newWidth = Convert.ToInt32(((double)oldWidth / oldHeight) * cMax);
                newHeight = cMax;
            }

            using (var img = imageFromStream.GetThumbnailImage(newWidth, newHeight, null, IntPtr.Zero))
            {
                using (var memThumb = new MemoryStream())
                {
                    img.Save(memThumb, ImageFormat.Gif);
                    return memThumb.ToArray();
                }
            }
        }

        /// <summary>
        /// Adds the original-to-current ID pair for this line item master, then recurses into its
        /// child masters and line items to cover the whole tree. Dictionary.Add throws if an
        /// original ID repeats, including one already in the map from an earlier call.
        /// </summary>
        public static void GetOriginalIdToIdMappingForLIM(clsLineItemMaster line, Dictionary<Guid, Guid> originalIDs)
        {
            originalIDs.Add(line.OriginalLineItemMasterID, line.LineItemMasterID);
            foreach (clsLineItemMaster childLIM in line.LineItemMasters)
            {
                GetOriginalIdToIdMappingForLIM(childLIM, originalIDs);
            }
            foreach (clsLineItem childLine in line.LineItems)
            {
                GetOriginalIdToIdMappingForLI(childLine, originalIDs);
            }
        }
        /// <summary>
        /// Adds the pair for a line item, then recurses through its nested line items.
        /// </summary>
        public static void GetOriginalIdToIdMappingForLI(clsLineItem childLine, Dictionary<Guid, Guid> originalIDs)
        {
            originalIDs.Add(childLine.OriginalLineItemID, childLine.LineItemID);
            foreach (clsLineItem childLine2 in childLine.LineItems)
            {
                GetOriginalIdToIdMappingForLI(childLine2, originalIDs);
            }
        }
    }
}
