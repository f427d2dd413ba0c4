/*
 * Reads and writes the on-disk form of a quote and manages the Locked column of the Quotes table.
 * The disk side uses a "<QuoteID>-D" folder under either the save path or the cache directory. It
 * holds the zipped main quote file, a search file, Attachments, Lines (one file per line item
 * master), LineItemDrawings and, for cache saves, UnitConfigurations. When loading,
 * GetPossibleDrawingFileNames lists the drawing files once, and LoadLineDataThread then loops over
 * queued line data, deserializing each master, attaching its drawings and unit configuration, and
 * adding it to m_oQuote; lock-guarded counters and a first-error slot let other threads watch that
 * worker. Saving writes the main file, search XML and attachments, then each master with its
 * drawings, and removes top-level leftovers only if every line succeeded. Each public lock method
 * takes m_oLockObject and opens one connection, and the private overloads reuse that connection so
 * "take lock, else check owner" runs as one sequence.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using Ionic.Zip;
using Ionic.Zlib;

using ZALDETIA.ApplicationConfiguration;
namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess
        : IDataAccess.IDataAccess
    {
        #region Private Methods

        /// <summary>
        /// Returns upper-cased file names from the quote's LineItemDrawings folder so they can be
        /// prefix-matched against ID.ToString().ToUpper() in LoadDrawingsShared; returns null when
        /// the folder does not exist, which makes both LoadDrawings overloads return early, while
        /// BaseDirectory is still set.
        /// </summary>
        private List<string> GetPossibleDrawingFileNames(Guid QuoteID, bool LoadingFromCache, out string BaseDirectory)
        {
            // The root and the quote ID are joined with no separator, so CacheDirectory and
            // msSavePath must end with a backslash; e.g. root "C:\Q\" gives
            // "C:\Q\<guid>-D\LineItemDrawings".
            BaseDirectory = (LoadingFromCache ? this.m_oCacheOptions.CacheDirectory : msSavePath) + QuoteID.ToString() + @"-D\LineItemDrawings";

            DirectoryInfo diDrawing = new DirectoryInfo(BaseDirectory);
            List<string> aFileNames = null;
            if (diDrawing.Exists)
            {
                FileInfo[] aFiles = diDrawing.GetFiles();
                // GetFiles gives an empty array for an empty folder, so an existing but empty
                // folder yields an empty list rather than null.
                if (aFiles != null)
                {
                    aFileNames = new List<string>(aFiles.Length);
                    foreach (FileInfo fi in aFiles)
                    {
                        aFileNames.Add(fi.Name.ToUpper());
                    }
                }
            }
            return aFileNames;
        }

        /// <summary>
        /// Gets the IDs of the line item masters marked for deletion in the saved quote.
        /// </summary>
        public List<Guid> GetDeletedLineItemMasterIDS(Guid QuoteID)
        {
            // Reads "<save path><QuoteID>-D\<QuoteID>", the same main file SaveQuoteToFileSystem
            // writes, always from msSavePath and never from the cache; with no file the result is
            // an empty list.
            List<Guid> aDeletedLineItemMasterIDs = new List<Guid>();
            string sQuotePath = QuoteID.ToString() + @"-D\";
            string sDeletedFile = msSavePath + sQuotePath + QuoteID.ToString();
            if (File.Exists(sDeletedFile))
            {
                // The whole quote is unzipped with cPassword and deserialized only to read its
                // DeleteLineItemMasterIDs.
                string sXML = Zip.UnZipData(File.ReadAllBytes(sDeletedFile), cPassword);
                ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                oQuote.LoadSerialization(sXML);
                aDeletedLineItemMasterIDs.AddRange(oQuote.DeleteLineItemMasterIDs);
            }
            return aDeletedLineItemMasterIDs;
        }

        /// <summary>
        /// Collects the IDs of line item masters by treating each file name in the quote's sLines
        /// folder as a GUID; files whose names do not parse are ignored, and a missing or empty
        /// folder gives an empty list.
        /// </summary>
        public List<Guid> GetLineItemMasterIDS(Guid QuoteID)
        {
            List<Guid> aLineItemMasterIDs = new List<Guid>();
            string sQuotePath = QuoteID.ToString() + @"-D\";
            string sDirectory = msSavePath + sQuotePath + sLines;
            if (Directory.Exists(sDirectory))
            {
                string[] aFileNames = Directory.GetFiles(sDirectory);
                if (aFileNames.Length > 0)
                {
                    foreach (string sFileName in aFileNames)
                    {
                        // Keeps only the text after the last backslash, i.e. the bare file name; a
                        // name with any added suffix makes the Guid constructor throw below and
                        // the file is skipped.
                        string sID = sFileName.Substring(sFileName.LastIndexOf(@"\") + 1);
                        Guid gID = Guid.Empty;
                        try
                        {
                            gID = new Guid(sID);
                        }
                        catch { }
                        // A file named with the all-zero GUID is also skipped, since Guid.Empty
                        // doubles as the "did not parse" marker.
                        if (gID != Guid.Empty)
                            aLineItemMasterIDs.Add(gID);
                    }
                }
            }
            return aLineItemMasterIDs;
        }

        /// <summary>
        /// Flag read by LoadLineDataThread's loop condition; the worker keeps polling while it is
        /// true even if the queue thread has stopped, so lines queued late are still picked up.
        /// </summary>
        private bool LoadingLines
        {
            get
            {
                lock (m_lLoadingLinesLocker)
                    return m_bLoadingLines;
            }
            set
            {
                lock (m_lLoadingLinesLocker)
                    m_bLoadingLines = value;
            }
        }

        /// <summary>
        /// Loads the master's main drawing and additional drawings from the listed files, then
        /// recurses into every child line item. Raw ("-R") bytes go to
        /// SerializedDrawingPrimesNative and old-format bytes are wrapped in a MemoryStream for
        /// SerializedDrawingPrimes. HasHadPrimesLoaded is set so a later call does not reload the
        /// main drawing.
        /// </summary>
        private void LoadDrawings(clsLineItemMaster oMaster, List<string> DrawingFileNames, string DrawingBaseDirectory)
        {
            if (DrawingFileNames == null)
                return; //nothing we can do here.
            byte[] MainDrawingData;
            bool MainDrawingUsesRawFormat;
            LoadDrawingsShared(oMaster.LineItemMasterID, oMaster.AdditionalDrawings, oMaster.HasHadPrimesLoaded, DrawingBaseDirectory, DrawingFileNames, out MainDrawingData, out MainDrawingUsesRawFormat);
            if (MainDrawingData != null && MainDrawingData.Length > 0)
            {
                if (MainDrawingUsesRawFormat)
                    oMaster.SerializedDrawingPrimesNative = MainDrawingData;
                else
                {
                    MemoryStream mWriter = new MemoryStream();
                    mWriter.Write(MainDrawingData, 0, MainDrawingData.Length);
                    oMaster.SerializedDrawingPrimes = mWriter;
                }
                oMaster.HasHadPrimesLoaded = true;
            }

            foreach (clsLineItem oLine in oMaster.LineItems)
                LoadDrawings(oLine, DrawingFileNames, DrawingBaseDirectory);
        }

        /// <summary>
        /// Scans every name starting with the upper-case ID and sorts it into one of three kinds:
        /// "&lt;ID&gt;-R" is a raw main drawing, "&lt;ID&gt;" is an old zipped main drawing, and
        /// "&lt;ID&gt;-&lt;n&gt;" is additional drawing section n. For names ["X-R","X","X-2"],
        /// "X-R" becomes the main key whatever order they come in, because a raw file sets
        /// UsingNativeFormat and the plain file is then ignored; "X-2" loads section 2.
        /// </summary>
        private void LoadDrawingsShared(Guid ID, LineItemDrawingList AdditionalDrawings, bool HasHadPrimesLoaded, string DrawingBaseDirectory, List<string> DrawingFileNames, out byte[] MainDrawingData, out bool MainDrawingUsesRawFormat)
        {
            string sData = "";
            int iDrawingID = 0;
            string[] IDAndDrawingID;

            MainDrawingData = null;
            MainDrawingUsesRawFormat = false;

            XmlDocument xLoader = null;

            bool UsingNativeFormat = false;
            string sDrawingKeyToUse = null;

            string ucID = ID.ToString().ToUpper();
            foreach (string sFileName in DrawingFileNames)
            {
                if (sFileName.StartsWith(ucID))
                {
                    if (sFileName == (ucID + "-R"))
                    {
                        //Using native format is more like a flag that we want to use native format for the drawing data.
                        //We don't have to unzip or un-base64 or just straight up load the data.
                        sDrawingKeyToUse = sFileName;

                        //We saw a raw format file, so that overrides the regular format.
                        UsingNativeFormat = true;
                    }
                    else if (sFileName == ucID)
                    {
                        //We only want the regular format file IF we haven't already found the raw format file.
                        if(UsingNativeFormat == false)
                        {
                            //Handling regular format, so unzip and un-base64 since that's the original/old format.
                            sDrawingKeyToUse = sFileName;
                        }
                    }
                    else
                    {
                        iDrawingID = -1;
                        IDAndDrawingID = sFileName.Split('-');

                        // A GUID already contains four hyphens, so the section number is taken
                        // from the last piece; "<guid>-3" yields 3, while a non-numeric last piece
                        // resets iDrawingID to -1 and the file is ignored.
                        if (IDAndDrawingID != null && IDAndDrawingID.Length > 1 &&
                           !Int32.TryParse(IDAndDrawingID[IDAndDrawingID.Length - 1], out iDrawingID))
                        {
                            iDrawingID = -1;
                        }

                        if (iDrawingID > -1 && AdditionalDrawings != null)
                        {
                            LineItemDrawing oAdditionalDrawing = AdditionalDrawings.FindByDrawingSection(iDrawingID);
                            // Sections not present in AdditionalDrawings, or already loaded, are
                            // skipped, so in-memory additional drawings are never overwritten by
                            // disk data.
                            if(oAdditionalDrawing != null && oAdditionalDrawing.HasHadPrimesLoaded == false)
                            {
                                sData = Zip.UnZipData(File.ReadAllBytes(Path.Combine(DrawingBaseDirectory, sFileName)), cPassword);
                                // An empty unzipped result leaves the section untouched rather
                                // than loading an empty document.
                                if (sData.Length > 0)
                                {
                                    xLoader = new XmlDocument();
                                    xLoader.LoadXml(sData);
                                    oAdditionalDrawing.LoadSerialization(xLoader.DocumentElement);
                                }
                            }
                        }
                    }
                }
            }

            // The main drawing file is read only when the caller's object has not loaded one yet.
            if (sDrawingKeyToUse != null && HasHadPrimesLoaded == false)
            {
                MainDrawingData = GetMainDrawingFromFile(DrawingBaseDirectory, sDrawingKeyToUse, UsingNativeFormat, out MainDrawingUsesRawFormat);
                // The result is raw when the file name was "-R" or when an old-format file carried
                // newformat="true"; either way the caller stores the bytes as native data.
                MainDrawingUsesRawFormat = UsingNativeFormat | MainDrawingUsesRawFormat;
            }
        }

        /// <summary>
        /// For raw files returns the bytes unchanged with NewFormat false. Otherwise it unzips to
        /// XML, reads an optional "newformat" attribute on the first element and base64-decodes
        /// that element's text. Returns null when unzipping gives empty text or no element is
        /// found.
        /// </summary>
        private byte[] GetMainDrawingFromFile(string BaseDirectory, string FileName, bool RawFormat, out bool NewFormat)
        {
            byte[] aSaveData = File.ReadAllBytes(Path.Combine(BaseDirectory, FileName));
            NewFormat = false;
            if (RawFormat) //raw format
                return aSaveData;

            //old cash old format for drawings! They used to only load this way!
            string unzippedData = Zip.UnZipData(aSaveData, cPassword);
            byte[] retValue = null;
            if (!String.IsNullOrEmpty(unzippedData))  //cash format
            {
                XmlReader xrLoader = XmlReader.Create(new StringReader(unzippedData));
                while (xrLoader.Read())
                {
                    if (xrLoader.NodeType == XmlNodeType.Element)
                    {
                        if (xrLoader.AttributeCount > 0)
                        {
                            while (xrLoader.MoveToNextAttribute())
                            {
                                if (xrLoader.Name == "newformat")
                                {
                                    // Boolean.Parse accepts only "true" or "false" (any case) and
                                    // throws on anything else, which aborts the whole drawing
                                    // load.
                                    NewFormat = Boolean.Parse(xrLoader.Value);
                                    break;
                                }
                            }
                            // The reader is left on an attribute after the loop, and
                            // ReadElementContentAsString must start on the element itself.
                            xrLoader.MoveToElement();
                        }
                        // ReadElementContentAsString throws if the element has child elements, so
                        // the first element must contain only the base64 text; only that first
                        // element is read.
                        retValue = Convert.FromBase64String(xrLoader.ReadElementContentAsString());
                        break;
                    }
                }
                xrLoader.Close();
            }
            return retValue;
        }

        /// <summary>
        /// Same flow as the master overload, applied to a line item and recursively to its
        /// sub-lines at any depth.
        /// </summary>
        private void LoadDrawings(clsLineItem oLine, List<string> DrawingFileNames, string DrawingBaseDirectory)
        {
            if (DrawingFileNames == null)
                return; //nothing we can do here.
            byte[] MainDrawingData;
            bool MainDrawingUsesRawFormat;
            LoadDrawingsShared(oLine.LineItemID, oLine.AdditionalDrawings, oLine.HasHadPrimesLoaded, DrawingBaseDirectory, DrawingFileNames, out MainDrawingData, out MainDrawingUsesRawFormat);
            if (MainDrawingData != null && MainDrawingData.Length > 0)
            {
                if (MainDrawingUsesRawFormat)
                    oLine.SerializedDrawingPrimesNative = MainDrawingData;
                else
                {
                    MemoryStream mWriter = new MemoryStream();
                    mWriter.Write(MainDrawingData, 0, MainDrawingData.Length);
                    oLine.SerializedDrawingPrimes = mWriter;
                }
                oLine.HasHadPrimesLoaded = true;
            }
            foreach (clsLineItem oSubLine in oLine.LineItems)
                LoadDrawings(oSubLine, DrawingFileNames, DrawingBaseDirectory);
        }

        /// <summary>
        /// In cache mode reads from "&lt;cache&gt;&lt;QuoteID&gt;-D\UnitConfigurations\"; otherwise
        /// from "&lt;save path&gt;UnitConfigurations\", a folder shared by all quotes, which
        /// matches where SaveQuoteToFileSystem writes. The file is named by LineItemMasterID.
        /// Returns null when the folder is missing; warnings and the last-context flag are
        /// discarded.
        /// </summary>
        private byte[] LoadUnitConfiguration(clsLineItemMaster oLIM, Guid QuoteID, bool LoadingFromCache)
        {
            string sUnitConfigurationWarnings = null;
            byte[] aUnitConfigurationData = null;

            string sUnitConfigPath = (LoadingFromCache ? this.m_oCacheOptions.CacheDirectory + QuoteID.ToString() + @"-D\" : msSavePath) + @"UnitConfigurations\";
            if (Directory.Exists(sUnitConfigPath))
            {
                bool bLoadSavedLastContext = false;

                UnitConfigurationHelper.LoadUnitConfigurationFromFile
                (
                    sUnitConfigPath + oLIM.LineItemMasterID.ToString(), oLIM,
                    DesiredUnitConfigurationFormat.Native, out sUnitConfigurationWarnings, out aUnitConfigurationData, false,
                    out bLoadSavedLastContext, m_oAppConfig.EnablePOFunctionality
                );
            }

            return aUnitConfigurationData;
        }

        /// <summary>
        /// Worker loop that drains m_oQuoteLineThread. Its settings are captured once at start, so
        /// changes made after the thread starts are not seen. Each pass raises ProcessCount before
        /// GetData and lowers it afterwards, so a nonzero count means an item is in hand. When the
        /// queue is empty it sleeps 10 ms and polls again.
        /// </summary>
        private void LoadLineDataThread()
        {
            try
            {
                bool bLoadingFromCache = m_oQuoteLineThread.LoadingFromCache;
                List<string> aDrawingFileNames = m_oQuoteLineThread.DrawingFileNames;
                string sDrawingBaseDirectory = m_oQuoteLineThread.DrawingBaseDirectory;
                bool bLoadUnitConfigurationForAllLines = m_oQuoteLineThread.LoadUnitConfigurationForAllLines;
                while (LoadingLines || m_oQuoteLineThread.Running)
                {
                    AddToProcessCount();
                    QuoteLineData oLineData = m_oQuoteLineThread.GetData();
                    if (oLineData != null)
                    {
                        clsLineItemMaster oMaster = new clsLineItemMaster();
                        oMaster.LoadSerialization(Zip.UnZipData(File.ReadAllBytes(oLineData.LineItemMasterFileName), cPassword));
                        // Stores the freshly loaded HashCode as OriginalHashCode on the master.
                        oMaster.OriginalHashCode = oMaster.HashCode;
                        // With no current quote the master is deserialized but its drawings are
                        // not loaded and it is not kept.
                        if (m_oQuote != null)
                        {
                            LoadDrawings(oMaster, aDrawingFileNames, sDrawingBaseDirectory);

                            // Unit configuration is loaded per line only from cache or when the
                            // queue thread asks for all lines.
                            if (bLoadingFromCache || bLoadUnitConfigurationForAllLines)
                            {
                                oMaster.UnitConfigurationNative = LoadUnitConfiguration(oMaster, m_oQuote.QuotationID, bLoadingFromCache);
                            }

                            // Deleted masters go to the quote's delete list instead of its live
                            // list, and both kinds are recorded in AllLineItemMasters.
                            if (!oMaster.Deleted)
                                m_oQuote.AddLineItemMaster(oMaster);
                            else
                                m_oQuote.AddLineItemMasterToDeleteList(oMaster);

                            //need to add this so that we know which ones were there before for deleting...
                            m_oQuote.AllLineItemMasters.Add(oLineData.LineItemMasterID);
                        }
                    }
                    else
                    {
                        Thread.Sleep(10);
                    }
                    SubtractFromProcessCount();
                }
            }
            catch (ThreadAbortException) { } //do nothing!
            catch (System.Exception ex)
            {
                LoadError = ex;
            }
        }

        /// <summary>
        /// ProcessCount and its two helpers share m_lAddCounter, so reads and the ++/-- steps never
        /// interleave across threads.
        /// </summary>
        private int ProcessCount
        {
            get
            {
                lock (m_lAddCounter)
                    return m_iProcessCount;
            }
        }
        private void AddToProcessCount()
        {
            lock (m_lAddCounter)
                m_iProcessCount++;
        }
        private void SubtractFromProcessCount()
        {
            lock (m_lAddCounter)
                m_iProcessCount--;
        }

        /// <summary>
        /// The setter stores a value only when no error is held yet or when clearing with null, so
        /// the first error wins: setting A then B keeps A, and setting null resets it.
        /// </summary>
        private System.Exception LoadError
        {
            get
            {
                lock (m_lLoadExLock)
                    return m_eLoadError;
            }
            set
            {
                lock (m_lLoadExLock)
                {
                    if (m_eLoadError == null || value == null)
                        m_eLoadError = value;
                }
            }
        }

        /// <summary>
        /// Writes a UTF-8 preamble plus the serialized quote into memory, deflate-compresses it,
        /// base64-encodes the result and hands the text to Encryption().Encrypt for the target
        /// path. Returns true, or throws if any step fails. This is a different format from the
        /// Zip.ZipData files used elsewhere.
        /// </summary>
        private bool SaveQuoteSerializationToFileSystem(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, string FileNameAndPath)
        {
            string sSerializedQuote = oQuote.GetSerialization(null);
            using (MemoryStream memoryStream = new MemoryStream())
            {
                byte[] aPreamble = Encoding.UTF8.GetPreamble();
                memoryStream.Write(aPreamble, 0, aPreamble.Length);
                byte[] bytes = Encoding.UTF8.GetBytes(sSerializedQuote);
                memoryStream.Write(bytes, 0, bytes.Length);
                sSerializedQuote = Convert.ToBase64String(DeflateStream.CompressBuffer(memoryStream.ToArray()));
                new Encryption().Encrypt(sSerializedQuote, FileNameAndPath);
            }

            return true;
        }


        /// <summary>
        /// Saves the main file, search XML and attachments, then the project file (non-cache only),
        /// then each live master and, if all of those succeeded, each deleted master. The result is
        /// false when any line failed, with details added to m_aOutputErrorList.
        /// </summary>
        private bool SaveQuoteToFileSystem(clsQuotation oQuote, bool DeleteMissingLines, bool SavingToCache)
        {
            string sSerializedQuote;
            bool bReturnValue = true;

            Guid gID = oQuote.QuotationID;
            string sFolderName = gID.ToString();
            string sQuotePath = sFolderName + @"-D\";
            gID = oQuote.QuotationID;
            string sSearchPath = gID.ToString() + sSearchExt;

            // Non-cache saves put quote files under msSavePath + "<ID>-D\" and unit configurations
            // in the shared msSavePath UnitConfigurations folder; cache saves below move
            // everything under the cache's own quote folder.
            string sFullQuoteMainFilesPath = msSavePath;

            string sFullUnitConfigPath = msSavePath + @"UnitConfigurations\";
            string sFullDrawingFilesPath = msSavePath + sQuotePath + @"LineItemDrawings\";

            //These are for only if we are saving to cache, otherwise we don't need to call save because LoadingFromCache only checks the Cache Directory.
            if (SavingToCache)
            {
                sFullQuoteMainFilesPath = this.m_oCacheOptions.CacheDirectory;
                
                sFullUnitConfigPath = sFullQuoteMainFilesPath + sQuotePath + @"UnitConfigurations\";
                sFullDrawingFilesPath = sFullQuoteMainFilesPath + sQuotePath + @"LineItemDrawings\";
            }

            sSerializedQuote = oQuote.GetSerialization(false, true, true, false);

            byte[] aSaveData = Zip.ZipData(sSerializedQuote, cPassword);

            if (!Directory.Exists(sFullQuoteMainFilesPath + sQuotePath))
                Directory.CreateDirectory(sFullQuoteMainFilesPath + sQuotePath);

            // The backup is deleted only when both the main file and the backup exist; SaveFile
            // then truncates and overwrites the main file.
            if (File.Exists(sFullQuoteMainFilesPath + sQuotePath + sFolderName) && File.Exists(sFullQuoteMainFilesPath + sQuotePath + sFolderName + sBakExt))
                File.Delete(sFullQuoteMainFilesPath + sQuotePath + sFolderName + sBakExt);
            SaveFile(sFullQuoteMainFilesPath + sQuotePath + sFolderName, aSaveData);


            if (this.m_oAppConfig != null)
            {
                // Search XML honours ForceUseOfQuoteContactName when configuration is present, and
                // passes false otherwise.
                sSerializedQuote = oQuote.GetSearchXML(m_oAppConfig.ForceUseOfQuoteContactName);
            }
            else
            {
                sSerializedQuote = oQuote.GetSearchXML(false);
            }
            if (File.Exists((sFullQuoteMainFilesPath + sQuotePath + sSearchPath)) && File.Exists((sFullQuoteMainFilesPath + sQuotePath + sSearchPath + sBakExt)))
                File.Delete(sFullQuoteMainFilesPath + sQuotePath + sSearchPath + sBakExt);
            SaveFile(sFullQuoteMainFilesPath + sQuotePath + sSearchPath, sSerializedQuote);


            //start the attachments...
            string sAttachmentsPath = @"Attachments\";
            // Attachment files are named "<AttachmentID>-<AttachmentHashCode>", so content with a
            // new hash gets a new file; attachments with null data write nothing, though the
            // folder is still created.
            foreach (QuoteAttachmentBase oAttachment in (List<QuoteAttachmentBase>)oQuote.QuoteAttachments)
            {
                gID = oAttachment.AttachmentID;
                string fileNameField = gID.ToString() + @"-" + oAttachment.AttachmentHashCode;

                if (!Directory.Exists(sFullQuoteMainFilesPath + sQuotePath + sAttachmentsPath))
                    Directory.CreateDirectory(sFullQuoteMainFilesPath + sQuotePath + sAttachmentsPath);

                if (oAttachment.AttachmentData != null)
                {
                    if (File.Exists(sFullQuoteMainFilesPath + sQuotePath + sAttachmentsPath + fileNameField))
                        File.Delete(sFullQuoteMainFilesPath + sQuotePath + sAttachmentsPath + fileNameField);
                    SaveFile((sFullQuoteMainFilesPath + sQuotePath + sAttachmentsPath + fileNameField), oAttachment.AttachmentData);
                }
            }

            if (SavingToCache == false)
                SaveProjectFile(oQuote.ProjectInfo);

            if (!Directory.Exists(sFullUnitConfigPath))
                Directory.CreateDirectory(sFullUnitConfigPath);

            if (!Directory.Exists(sFullDrawingFilesPath))
                Directory.CreateDirectory(sFullDrawingFilesPath);

            //start the lines...
            clsLineItem oCompareLine = new clsLineItem();
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                SaveLineToFileSystem(oLIM, sFullQuoteMainFilesPath + sQuotePath, SavingToCache, ref bReturnValue, sFullUnitConfigPath, sFullDrawingFilesPath, oCompareLine);
            }

            //ok, save the deleted ones too
            if (bReturnValue)
            {
                foreach (clsLineItemMaster oLIM in oQuote.LineItemMasterListToDelete)
                    SaveLineToFileSystem(oLIM, sFullQuoteMainFilesPath + sQuotePath, SavingToCache, ref bReturnValue, sFullUnitConfigPath, sFullDrawingFilesPath, oCompareLine);
            }

            // Files named "<ID>", the search file and their backups sitting directly in the root,
            // outside the "-D" folder, are removed only after every line saved.
            if (bReturnValue)
            {
                //remove search...
                if (File.Exists((sFullQuoteMainFilesPath + sFolderName)))
                    File.Delete(sFullQuoteMainFilesPath + sFolderName);
                if (File.Exists((sFullQuoteMainFilesPath + sFolderName + sBakExt)))
                    File.Delete(sFullQuoteMainFilesPath + sFolderName + sBakExt);
                if (File.Exists((sFullQuoteMainFilesPath + sSearchPath)))
                    File.Delete(sFullQuoteMainFilesPath + sSearchPath);
                if (File.Exists((sFullQuoteMainFilesPath + sSearchPath + sBakExt)))
                    File.Delete(sFullQuoteMainFilesPath + sSearchPath + sBakExt);
            }

            return bReturnValue;
        }

        /// <summary>
        /// Writes "&lt;QuoteDirectory&gt;Lines\&lt;MasterID&gt;", then the unit configuration as
        /// "&lt;unit config path&gt;&lt;MasterID&gt;", then the drawings. Success is AND-ed in, so
        /// one failed master makes the whole save false without stopping the others.
        /// </summary>
        private void SaveLineToFileSystem(clsLineItemMaster oLIM, string QuoteDirectory, bool SavingToCache, ref bool Success, string sFullUnitConfigPath, string sFullDrawingFilesPath, ZALDETIA.CommonLibrary.Quotation.clsLineItem CompareLineItem)
        {
            string sID = oLIM.LineItemMasterID.ToString();
            string sSavePath = QuoteDirectory + @"Lines\";
            string sFullSavePath = sSavePath + sID;
            if (!Directory.Exists(sSavePath))
                Directory.CreateDirectory(sSavePath);

            byte[] aSaveData = Zip.ZipData(oLIM.GetSerializationForSaving(true, false, false, CompareLineItem), cPassword);

            //Don't load the options from disk, that isn't required since the options will be loaded from in memory since the options were just saved first.
            byte[] aSaveUnitConfig = null;
            // Unit configuration bytes are written only when loaded or when saving to cache;
            // otherwise nothing is written and any existing file is left as it was.
            if (oLIM.IsUnitConfigurationLoaded)
                aSaveUnitConfig = oLIM.UnitConfigurationNative;
            else if (SavingToCache)
                aSaveUnitConfig = oLIM.UnitConfigurationNative;

            if (File.Exists(sFullSavePath) && File.Exists(sFullSavePath + sBakExt))
                File.Delete(sFullSavePath + sBakExt);

            bool bLocalSuccess = true;
            bool bErrorThrown = false;
            // Any exception from the three writes is recorded with its message, source and stack
            // trace rather than rethrown; files written before the failure stay on disk.
            try
            {
                SaveFile(sFullSavePath, aSaveData);
                if (aSaveUnitConfig != null && aSaveUnitConfig.Length > 0)
                    SaveFile(sFullUnitConfigPath + sID, aSaveUnitConfig);
                SaveDrawings(oLIM, sFullDrawingFilesPath);
            }
            catch (System.Exception ex)
            {
                OutputError oError = new OutputError();
                oError.lim = oLIM;
                oError.Description = @"An error occurred while saving this quote or order to your computer." + ex.Message + ex.Source + ex.StackTrace;
                m_aOutputErrorList.Add(oError);

                bLocalSuccess = false;
                bErrorThrown = true;
            }

            if (!bLocalSuccess && !bErrorThrown)
            {
                OutputError oError = new OutputError();
                oError.lim = oLIM;
                oError.Description = @"An error occurred while saving this quote or order to your computer.";
                m_aOutputErrorList.Add(oError);
            }
            Success = Success && bLocalSuccess;
        }

        /// <summary>
        /// Creates the drawing folder once for the master; the line item overload relies on this
        /// and does not create it.
        /// </summary>
        private void SaveDrawings(clsLineItemMaster oMaster, string DirectoryToSaveInto)
        {
            DirectoryInfo di = new DirectoryInfo(DirectoryToSaveInto);
            if (di.Exists == false)
                di.Create();
            SaveDrawingShared(oMaster.LineItemMasterID, DirectoryToSaveInto, oMaster.SerializedDrawingPrimesNative,
                oMaster.UnitDrawingSerialize, oMaster.AdditionalDrawings);

            foreach (clsLineItem oLine in oMaster.LineItems)
                SaveDrawings(oLine, DirectoryToSaveInto);
        }

        private void SaveDrawings(clsLineItem oLine, string DirectoryToSaveInto)
        {
            SaveDrawingShared(oLine.LineItemID, DirectoryToSaveInto, oLine.SerializedDrawingPrimesNative,
                oLine.UnitDrawingSerialize, oLine.AdditionalDrawings);

            foreach (clsLineItem oSubLine in oLine.LineItems)
                SaveDrawings(oSubLine, DirectoryToSaveInto);
        }

        /// <summary>
        /// Writes the main drawing as "&lt;ID&gt;-R" only when UnitDrawingSerialize is set and
        /// native bytes are non-empty, then tries to delete the old "&lt;ID&gt;" file and ignores
        /// any failure, since loading prefers "-R" anyway. Each additional drawing is serialized to
        /// XML, zipped and written as "&lt;ID&gt;-&lt;DrawingSection&gt;". These are the same three
        /// name patterns LoadDrawingsShared parses.
        /// </summary>
        private void SaveDrawingShared(Guid ID, string DirectoryToSaveInto, byte[] MainDrawingSerializedPrimesNative,
            bool UnitDrawingSerialize, LineItemDrawingList AdditionalDrawings)
        {
            string FileComplement = ID.ToString();

            if (UnitDrawingSerialize && MainDrawingSerializedPrimesNative != null && MainDrawingSerializedPrimesNative.Length > 0)
            {
                string MainFileName = DirectoryToSaveInto + FileComplement;
                byte[] SerializedPrimes = UnitDrawingSerialize && MainDrawingSerializedPrimesNative != null ? MainDrawingSerializedPrimesNative : new byte[0];

                SaveFile(MainFileName + "-R", SerializedPrimes);

                if (File.Exists(MainFileName))
                {
                    try
                    {
                        File.Delete(MainFileName);
                    }
                    catch { }
                }

            }

            if (AdditionalDrawings != null)
            {
                foreach (LineItemDrawing oDrawing in AdditionalDrawings)
                {
                    StringBuilder sXml = new StringBuilder();
                    XmlWriter xWriter = XmlWriter.Create(sXml, XmlSettingHelper.GetSettings());
                    oDrawing.GetSerialization(xWriter, false, false, true, null);
                    xWriter.Flush();
                    xWriter.Close();
                    SaveFile(DirectoryToSaveInto + FileComplement + "-" + oDrawing.DrawingSection.ToString(),
                        Zip.ZipData(sXml.ToString(), cPassword));
                }
            }

        }

        /// <summary>
        /// OpenOrCreate does not truncate on its own, hence SetLength(0). StreamWriter on a stream
        /// writes UTF-8 without a byte-order mark, and closing it also closes Fs, so the later
        /// disposals have nothing left to do.
        /// </summary>
        private void SaveFile(string FileAndPath, string Data)
        {
            using (FileStream Fs = new FileStream(FileAndPath, FileMode.OpenOrCreate))
            {
                //empty the file first, in case the stream is shorter then the
                //file, we don't want left over data.
                Fs.SetLength(0);
                using (StreamWriter FileStr = new StreamWriter(Fs))
                {
                    FileStr.Write(Data);
                    FileStr.Close();
                    Fs.Close();
                }
            }
        }

        private void SaveFile(string FileAndPath, byte[] Data)
        {
            using (FileStream Fs = new FileStream(FileAndPath, FileMode.OpenOrCreate))
            {
                //empty the file first, in case the stream is shorter then the
                //file, we don't want left over data.
                Fs.SetLength(0);
                using (BinaryWriter FileStr = new BinaryWriter(Fs))
                {
                    // BinaryWriter.Write(byte[]) writes the bytes alone with no length prefix, so
                    // the file holds exactly Data.
                    FileStr.Write(Data);
                    FileStr.Close();
                    Fs.Close();
                }
            }
        }

        /// <summary>
        /// Loads the quote with false as its second argument, sets the status and saves it through
        /// EditQuote without deleting missing lines.
        /// </summary>
        public void UpdateQuoteStatus(Guid QuoteID, QuoteStatus qs)
        {
            ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote = LoadQuote(QuoteID, false);
            oQuote.Status = qs;
            // Returning to open (None) clears the contract and book dates to DateTime.MinValue.
            if (qs == QuoteStatus.None)
            {
                oQuote.ContractDate = DateTime.MinValue;
                oQuote.BookDate = DateTime.MinValue;
            }

            this.EditQuote(oQuote, false);
        }

        /// <summary>
        /// True when a row exists whose Locked is non-null, whoever holds it; a missing quote gives
        /// false. The GUID is written into the SQL text through SQLHelper.GetGuidSyntax for the
        /// configured database type.
        /// </summary>
        public bool QuoteIsLocked(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbDataReader dReader;
                bool LockedReturn = false;

                DbConnection oConnection = GetDBConnection();

                sQuery = "select Locked from quotes where QuoteID = " +
                    SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID) + " and locked is not null";

                DbCommand dCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, oConnection);

                dCommand.CommandType = CommandType.Text;
                dReader = dCommand.ExecuteReader();

                if (dReader.Read())
                {
                    LockedReturn = true;
                }
                dReader.Close();

                CloseDBConnection(oConnection);

                return LockedReturn;
            }
        }

        /// <summary>
        /// Opens a connection, delegates to the private overload, and closes the connection even if
        /// the query throws.
        /// </summary>
        public bool QuoteIsLocked(Guid quoteID, Guid lockID)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = GetDBConnection();
                try
                {
                    return QuoteIsLocked(quoteID, lockID, oConnection);
                }
                finally
                {
                    CloseDBConnection(oConnection);
                }
            }
        }
        /// <summary>
        /// True only when the quote's Locked equals lockID; ExecuteScalar gives null when no row
        /// matches. The "?" placeholders are positional, so the parameters must be added in query
        /// order: QuoteID first, then LockID.
        /// </summary>
        private bool QuoteIsLocked(Guid quoteID, Guid lockID, DbConnection conn) //helper - no locking since this is private.
        {
            string sQuery = "SELECT 1 FROM Quotes WHERE QuoteID = ? AND Locked = ?";

            using (DbCommand dCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, conn))
            {
                dCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "QuoteID", quoteID));
                dCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "LockID", lockID));

                object lockStatus = dCommand.ExecuteScalar();

                return lockStatus != null && !(lockStatus == DBNull.Value);
            }
        }

        /// <summary>
        /// Maps the Locked column to a LockReason: no row gives NotFound and a NULL value gives
        /// NotLocked.
        /// </summary>
        public LockReason QuoteLocked(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbDataReader dReader;
                LockReason lrReturn = LockReason.NotFound;

                DbConnection oConnection = GetDBConnection();

                sQuery = "Select Locked from Quotes where QuoteID = " +
                    SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

                DbCommand dCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, oConnection);

                dCommand.CommandType = CommandType.Text;
                dReader = dCommand.ExecuteReader();

                if (dReader.Read())
                {
                    if (!dReader.IsDBNull(0))
                    {
                        // The column value is cast straight to Guid, so the provider must return
                        // Locked as a Guid.
                        Guid Locked = (Guid)dReader[0];

                        // A Guid.Empty lock or a processing ID means processing; the current user,
                        // the order process and any other user follow in that order. If no row is
                        // found, NotFound is kept.
                        if (Locked == Guid.Empty || m_alProcessingID.Contains(Locked))
                            lrReturn = LockReason.LockedForProcessing;
                        else if (Locked == this.gUserID)
                            lrReturn = LockReason.LockedByCurrentUser;
                        else if (Locked == GeneralConstants.OrderProcessUserID)
                            lrReturn = LockReason.LockedForOrderProcessing;
                        else
                            lrReturn = LockReason.LockedByAnotherUser;
                    }
                    else
                        lrReturn = LockReason.NotLocked;
                }
                dReader.Close();

                CloseDBConnection(oConnection);

                return lrReturn;
            }
        }

        /// <summary>
        /// Tries to take the lock, and if that changes no row, checks whether userID already holds
        /// it. Locked NULL gives true with newLock true; Locked = userID gives true with newLock
        /// false; another holder or no such quote gives false. Both statements share one connection
        /// under m_oLockObject.
        /// </summary>
        public bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                try
                {
                    newLock = LockQuoteExclusive(quoteID, userID, conn);
                    if (newLock)
                        return true;
                    return QuoteIsLocked(quoteID, userID, conn);
                }
                finally
                {
                    CloseDBConnection(conn);
                }
            }
        }
        /// <summary>
        /// Same check, with the newLock result thrown away.
        /// </summary>
        public bool LockQuoteOrContinueLock(Guid quoteID, Guid userID)
        {
            bool tempIgnored;
            return LockQuoteOrContinueLock(quoteID, userID, out tempIgnored);
        }

        public bool LockQuoteExclusive(Guid quoteID, Guid userID)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                try
                {
                    return LockQuoteExclusive(quoteID, userID, conn);
                }
                finally
                {
                    CloseDBConnection(conn);
                }
            }
        }
        /// <summary>
        /// The "Locked IS NULL" condition makes take-if-free a single UPDATE, and one or more
        /// changed rows means the lock was taken. Parameters follow placeholder order: the user ID
        /// for SET, then QuoteID.
        /// </summary>
        private bool LockQuoteExclusive(Guid quoteID, Guid userID, DbConnection conn)
        {
            string sqlChoose = "UPDATE Quotes SET Locked = ? WHERE QuoteID = ? AND Locked IS NULL";
            using (DbCommand dCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlChoose, conn))
            {
                //always need to check if we were free from lock
                dCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "UserID", userID));
                dCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "QuoteID", quoteID));

                return dCommand.ExecuteNonQuery() > 0;
            }
        }

        public void UnlockQuote(Guid quoteID, Guid userID)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = GetDBConnection();
                try
                {
                    UnlockQuote(quoteID, userID, oConnection);
                }
                finally
                {
                    CloseDBConnection(oConnection);
                }
            }
        }
        /// <summary>
        /// Clears Locked only when it equals userID, so another holder's lock is left intact. When
        /// cache saving is on and a row changed, it passes UnlockQuoteOnCacheFromOpen a quote
        /// object carrying only the ID. Parameters follow placeholder order: QuoteID, then the user
        /// ID.
        /// </summary>
        private void UnlockQuote(Guid quoteID, Guid userID, DbConnection conn)
        {
            bool unlockHappened = false;
            string sqlChoose = "UPDATE Quotes SET Locked = NULL WHERE QuoteID = ? AND Locked = ?";
            //always need to check if we were free from lock
            using (DbCommand unLockCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlChoose, conn))
            {
                unLockCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "QuoteID", quoteID));
                unLockCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "UserID", userID));

                unlockHappened = unLockCommand.ExecuteNonQuery() > 0;
            }

            if (m_oCacheOptions.SaveAndOpenQuoteFromCache && unlockHappened)
            {
                clsQuotation dummyQuote = new clsQuotation();  //the quote will be removed so we don't need the rest of this stuff anyways..
                dummyQuote.QuotationID = quoteID;

                this.UnlockQuoteOnCacheFromOpen(dummyQuote);
            }
        }

        /// <summary>
        /// One connection serves every ID; an exception stops the remaining unlocks but still
        /// closes the connection, and an empty list only opens and closes it.
        /// </summary>
        public void UnlockQuotes(List<Guid> quoteIDs, Guid userID)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = GetDBConnection();
                try
                {
                    foreach (Guid quoteID in quoteIDs)
                        UnlockQuote(quoteID, userID, oConnection);
                }
                finally
                {
                    CloseDBConnection(oConnection);
                }
            }
        }

        /// <summary>
        /// Serializes the quote to the given path under m_oLockObject, using the deflate, base64
        /// and Encryption format.
        /// </summary>
        public bool SaveQuoteXML(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, string FileNameAndPath)
        {
            lock (m_oLockObject)
            {
                return SaveQuoteSerializationToFileSystem(oQD, FileNameAndPath);
            }
        }

        /// <summary>
        /// Forwards to the three-argument EditQuote with null as the third argument.
        /// </summary>
        public bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines)
        {
            return EditQuote(oQD, DeleteMissingLines, null);
        }

        #endregion
    }
}
