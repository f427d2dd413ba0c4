/*
 * Abstract remotable room that owns a list of walls (window groups) and a set of room-level
 * settings pushed down to them. Each concrete property setter stores its value in a backing field
 * and then copies it to every wall currently in Walls, while SetWallDefaultData copies the stored
 * values onto a wall a subclass is adding. GetSerialization writes the room's style, questions,
 * wall names and each wall's own XML into one string; LoadSerialization reads that shape back into
 * this room, appends walls and wall names, and returns an XML "messages" document of conversion
 * errors. CalculateHashCode hashes the serialization produced without version and ID data.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;

namespace WeltaRia;
public abstract class ARoom : MarshalByRefObject, IDisposable
{
    #region Fields

    /// <summary>
    /// Written as the Version attribute only when not serializing for a hash, so changing it leaves
    /// room hash codes unchanged.
    /// </summary>
    private const int SerializationVersion = 2;

    private DiscountInfoList m_oAvailableDiscountInfos;
    private PromotionList m_oAvailablePromotions;
    private WarrantyList m_lWarrantiesAvailable;
    private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
    private ParadigmPerformanceList m_oParadigmPerformanceList;
    private Hashtable m_htPropertyBag;
    private PricingVersions m_ePricingVersion;
    private DateTime m_dtMarkupDate;
    private bool m_bDebugMode;
    /// <summary>
    /// Defaults to true, so walls allow BOM generation unless a caller turns it off.
    /// </summary>
    private bool m_bCanGenerateBOM = true;
    private bool m_bCallConfiguratorOnQtyChange;
    /// <summary>
    /// Defaults to 1; copied into every wall created by LoadSerialization before that wall loads.
    /// </summary>
    private float m_fQuantity = 1;
    private bool m_bScreensRequired;
    private bool m_bFromQuoteTemplate;
    private int m_iRapidResponseReasonID = 0;
    private string m_sCommentRoomField = String.Empty;
    private clsQuotation m_oQuote;
    private bool m_bNeedsExtraServerProcessing;
    private string m_sShortDescription = String.Empty;
    /// <summary>
    /// Starts as an empty list so BrokenOutDescriptions is never null before it is set.
    /// </summary>
    private List<clsBrokenOutDescription> m_oBrokenOutDescriptionList = new List<clsBrokenOutDescription>();
    private int m_iBaseNumber;
    private bool m_bDrawEntireUnitDimensions;

    #endregion

    #region Abstract Methods
    public abstract void ClearAllData();

    public abstract System.Collections.ArrayList GetPrimeContainers();

    /// <summary>
    /// DrawWalls defaults to true, so callers that omit it get walls drawn as well.
    /// </summary>
    public abstract System.Collections.ArrayList GetPrimeContainers(DrawingSection ds,
         bool DoDraw, bool DrawWalls = true);

    public abstract PrimeContainer oPC
    {
        set;
        get;
    }

    public abstract PrimeContainer GetPC(DrawingSection ds);

    public abstract void DrawAllWalls();

    public abstract void DrawMe();

    public abstract void DrawMe(DrawingSection ds, bool DrawWalls);

    public abstract IDataAccess DataAccess
    {
        set;
        get;
    }

    public abstract MIREVELLibrary LibraryObject
    {
        set;
        get;
    }


    public abstract Guid ID
    {
        set;
        get;
    }

    public abstract WindowGroupList Walls
    {
        set;
        get;
    }


    public abstract clsNameValueList ReportValues
    {
        set;
        get;
    }

    public abstract QuestionList RoomQuestions
    {
        set;
        get;
    }

    public abstract Dictionary<int, String> WallNames
    {
        set;
        get;
    }

    public abstract bool WallNamesReadOnly
    {
        set;
        get;
    }

    public abstract string RoomStyle
    {
        set;
        get;
    }

    public abstract LimitationList LimitationErrors
    {
        get;
        set;
    }
    /// <summary>
    /// Subclasses build a wall from a name; the base class itself never calls this.
    /// </summary>
    public abstract AWindowGroup CreateWall(String WallName); 


    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="sAnswer"></param>
    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public abstract void TrackQuestionChange(Question question, string sAnswer);
    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="fAnswer"></param>
    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public abstract void TrackQuestionChange(Question question, float fAnswer);
    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="answer"></param>
    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public abstract void TrackQuestionChange(Question question, Answer answer);

    public abstract ArrayList CalcAllLimitations();

    public abstract ArrayList CalcAllLimitations(AWindowGroup oAWG);

    public abstract ArrayList CalcAllLimitations(AWindowGroup oWG, bool RoomLevelOnly, bool RunPKLogic);

    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="answer"></param>
    /// <param name="answeredBy"></param>
    public abstract void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);
    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="stringvalue"></param>
    /// <param name="answeredBy"></param>
    public abstract void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy);
    /// <summary>
    /// Track Question Value as Question Changes
    /// </summary>
    /// <param name="question"></param>
    /// <param name="floatvalue"></param>
    /// <param name="answeredBy"></param>
    public abstract void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy);

    #endregion

    #region Helper Methods


    /// <summary>
    /// Keeps the remoted object alive indefinitely
    /// </summary>
    /// <returns></returns>
    public override object InitializeLifetimeService()
    {
        // A null lease under .NET remoting means the room never expires by lease timeout.
        return null;
    }
    /// <summary>
    /// Cleanup for remoting
    /// </summary>
    public void Dispose()
    {

    }

    //For Change PK
    public string GetSerialization(bool forHashCode, int PKVersion)
    {
        // The XML is built into a StringBuilder; with forHashCode true the Version and PKVersion
        // attributes and the id element are skipped, so two rooms differing only in ID or
        // serialization version yield identical text and therefore identical hashes.
        StringBuilder sbSerializedData = new StringBuilder();
        XmlWriter writer = XmlWriter.Create(sbSerializedData, XmlSettingHelper.GetSettings());

        writer.WriteStartElement("room");

        CultureInfo uiInfo = CultureInfo.InvariantCulture;

        if (!forHashCode)
        {
            writer.WriteAttributeString("Version", ARoom.SerializationVersion.ToString());
            writer.WriteAttributeString("PKVersion", PKVersion.ToString());
        }

        // The ID is not always necessary
        if (!forHashCode)
        {
            writer.WriteStartElement("id");
            writer.WriteAttributeString("Value", ID.ToString());
            writer.WriteEndElement();
        }

        writer.WriteStartElement("roomstyle");
        writer.WriteAttributeString("Value", RoomStyle);
        writer.WriteEndElement();

        writer.WriteStartElement("wallnamesreadonly");
        writer.WriteAttributeString("Value", WallNamesReadOnly.ToString());
        writer.WriteEndElement();

        // Room questions are written by the shared helper at room level; LoadSerialization reads
        // them back from room/roomquestions/roomquestion, so both must agree on that layout.
        UnitConfigSerializationHelper.WriteQuestions(writer,
                                              new PKSerializationParams { ForHashCode = forHashCode },
                                              RoomQuestions,
                                              UnitConfigSerializationHelper.QuestionSerializationLevel.Room);

        writer.WriteStartElement("wallnames");

        // Each entry becomes a wallname element holding wgindex and name children, each with its
        // value in a Value attribute, e.g. key 0 and "Front" give wgindex Value="0" and name
        // Value="Front".
        foreach (int iKey in this.WallNames.Keys)
        {
            writer.WriteStartElement("wallname");
            writer.WriteStartElement("wgindex", null);
            writer.WriteAttributeString("Value", iKey.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("name", null);
            writer.WriteAttributeString("Value", this.WallNames[iKey]);
            writer.WriteEndElement();
            writer.WriteEndElement();
        }
        writer.WriteEndElement();


        writer.WriteStartElement("windowgroups");

        // Each wall's serialization is inserted with WriteRaw, so it goes into the output
        // unchanged and unescaped; the loader later picks these out as
        // room/windowgroups/windowgroup.
        foreach (AWindowGroup oAWindowGroup in this.Walls)
        {
            writer.WriteRaw(oAWindowGroup.GetSerialization(true, PKVersion, forHashCode, false));
        }

        writer.WriteEndElement();

        writer.WriteEndElement();

        // Flushing and closing before reading the builder ensures all buffered output, including
        // the closing tags, is in the returned string.
        writer.Flush();
        writer.Close();

        return sbSerializedData.ToString();

    }

    //For Change PK
    public void LoadSerialization(String roomSerialization, bool checkPKUpdate)
    {
        // Loads without preferences and discards the returned messages XML.
        LoadSerialization(roomSerialization, checkPKUpdate, null);
    }

    //For Change PK
    public string LoadSerialization(String roomSerialization, bool checkPKUpdate,
                                  clsPreferencesList prefs)
    {
        // Parses the whole string at once; malformed XML throws from LoadXml before any room state
        // is changed.
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(roomSerialization);

        XmlNodeList roomnodes;
        XmlNode tempNode;
        bool flag;
        Guid id;

        // Note : I use a string builder here instead of relying on Xml
        // Reading because it would take a larger rewrite to use XmlReader.  Hopefully, this will
        // be rewritten in the future.
        var builder = new StringBuilder();
        // Collects conversion errors as XML; when checkPKUpdate is false this method adds none
        // itself, so only the walls' own messages end up inside the messages element.
        var writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

        writer.WriteStartElement("messages");

        roomnodes = doc.SelectNodes("room/id");

        // Each simple setting reads the first attribute of the first matching node, relying on
        // Value being the only attribute GetSerialization writes; a missing element leaves the
        // current value untouched, as happens for id in hash-mode output.
        if (roomnodes != null && roomnodes.Count > 0)
        {
            this.ID = new Guid(roomnodes[0].Attributes[0].Value);
        }

        roomnodes = doc.SelectNodes("room/roomstyle");

        if (roomnodes != null && roomnodes.Count > 0)
        {
            this.RoomStyle = roomnodes[0].Attributes[0].Value;
        }

        roomnodes = doc.SelectNodes("room/wallnamesreadonly");

        if (roomnodes != null && roomnodes.Count > 0)
        {
            // Convert.ToBoolean accepts the "True"/"False" text that bool.ToString produced on
            // write.
            this.WallNamesReadOnly = Convert.ToBoolean(roomnodes[0].Attributes[0].Value);
        }

        roomnodes = doc.SelectNodes("room/roomquestions/roomquestion");
        // Stored questions are matched to this room's current RoomQuestions by ID; room questions
        // absent from the XML keep their present values.
        foreach (XmlNode roomnode in roomnodes)
        {
            tempNode = roomnode.SelectSingleNode("id");
            // Each stored question needs an id element; displayname is optional and only feeds
            // error messages.
            Guid questionId = new Guid(tempNode.Attributes[0].Value);

            tempNode = roomnode.SelectSingleNode("displayname");
            string storedQuestionDispName = (tempNode != null) ? tempNode.Attributes[0].Value : "Unknown";

            // Records whether any current question matched the stored ID, so a stored question
            // with no match can be reported afterwards.
            flag = false;
            foreach (Question question in this.RoomQuestions)
            {
                if (question.QuestionID == questionId)
                {
                    flag = true;

                    tempNode = roomnode.SelectSingleNode("answeredby");
                    if (tempNode != null)
                    {
                        // AnsweredBy is stored as its integer enum value; answeredby and locked
                        // are optional here, while currentfloatvalue and currentstringvalue are
                        // read without a null check and must be present.
                        question.AnsweredBy = (AnsweredBy)Convert.ToInt32(tempNode.Attributes[0].Value);
                    }

                    tempNode = roomnode.SelectSingleNode("locked");
                    if (tempNode != null)
                    {
                        question.Locked = Convert.ToBoolean(tempNode.Attributes[0].Value);
                    }

                    tempNode = roomnode.SelectSingleNode("currentfloatvalue");
                    question.CurrentFloatValue = (float)Convert.ToDouble(tempNode.Attributes[0].Value);

                    tempNode = roomnode.SelectSingleNode("currentstringvalue");
                    question.CurrentStringValue = tempNode.Attributes[0].Value;

                    tempNode = roomnode.SelectSingleNode("currentanswerid");
                    // A missing currentanswerid, or Guid.Empty, means no answer is restored and
                    // CurrentAnswer keeps whatever value it had.
                    id = tempNode != null ? new Guid(tempNode.Attributes[0].Value) : Guid.Empty;
                    if (id != Guid.Empty)
                    {
                        tempNode = roomnode.SelectSingleNode("answername");
                        string storedAnswerName = tempNode != null ? tempNode.Attributes[0].Value : "Unknown";

                        bool foundAnswer = false;

                        // The first answer with the stored ID becomes current; if none matches,
                        // CurrentAnswer is left as it was.
                        foreach (Answer answer in question.Answers)
                        {
                            if (answer.ID == id)
                            {
                                question.CurrentAnswer = answer;
                                foundAnswer = true;
                                break;
                            }
                        }

                        // An answer that no longer exists on the question is reported as
                        // AnswerRemoved at Unit level, but only when checking for product
                        // knowledge updates.
                        if (checkPKUpdate && !foundAnswer)
                        {
                            PKConversionErrors errors = new PKConversionErrors();
                            errors.ErrorMessage =
                                string.Format(InterfaceResources.Strings.AnswerRemovedFromRoomQuestion,
                                              storedAnswerName, storedQuestionDispName);
                            errors.ObjectName = storedAnswerName;
                            errors.PKConversionError = PKConversionErrorsType.AnswerRemoved;
                            errors.PKConversionErrorLevel = PKConversionErrorLevels.Unit;
                            errors.WriteSerialization(writer);
                        }
                    }
                }
            }


            // A stored question with no counterpart in RoomQuestions is reported as
            // QuestionRemoved when checkPKUpdate is set; otherwise it is skipped silently.
            if (checkPKUpdate && !flag)
            {
                PKConversionErrors errors = new PKConversionErrors();
                errors.ErrorMessage = string.Format(InterfaceResources.Strings.QuestionRemovedFromRoom, storedQuestionDispName);
                errors.ObjectName = storedQuestionDispName;
                errors.PKConversionError = PKConversionErrorsType.QuestionRemoved;
                errors.PKConversionErrorLevel = PKConversionErrorLevels.Unit;
                errors.WriteSerialization(writer);
            }
        }

        roomnodes = doc.SelectNodes("room/wallnames/wallname");
        foreach (XmlNode roomnode in roomnodes)
        {
            // Dictionary.Add throws on a duplicate key, so WallNames must not already contain any
            // index being loaded.
            this.WallNames.Add(Convert.ToInt32(roomnode.SelectSingleNode("wgindex").Attributes[0].Value),
                                      roomnode.SelectSingleNode("name").Attributes[0].Value);
        }

        roomnodes = doc.SelectNodes("room/windowgroups/windowgroup");
        for (int i = 0; i < roomnodes.Count; i++)
        {
            // Each stored wall starts as a fresh standard window group from DataAccess and is
            // seeded with room settings before its own load runs, so the load sees them; unlike
            // SetWallDefaultData, only these settings are copied here.
            AWindowGroup oAWindowGroup = (AWindowGroup)this.DataAccess.GetWindowGroupStandardObject();
            oAWindowGroup.Quantity = m_fQuantity; //required for wrapping
            oAWindowGroup.CallConfiguratorOnQtyChange = m_bCallConfiguratorOnQtyChange;
            oAWindowGroup.CanGenerateBOM = m_bCanGenerateBOM;
            oAWindowGroup.ScreensRequired = m_bScreensRequired;
            oAWindowGroup.FromQuoteTemplate = m_bFromQuoteTemplate;
            oAWindowGroup.RapidResponseReasonID = m_iRapidResponseReasonID;
            oAWindowGroup.NeedsExtraServerProcessing = m_bNeedsExtraServerProcessing;
            oAWindowGroup.BaseNumber = this.BaseNumber;

            // Tells the wall whether this load is checking for product knowledge updates, matching
            // the checkPKUpdate passed to its load.
            oAWindowGroup.UpdatePKRunning = checkPKUpdate;

            // The wall's returned messages are appended raw, so the result mixes room-level and
            // wall-level messages.
            writer.WriteRaw(oAWindowGroup.LoadSerialization(roomnodes[i].OuterXml, checkPKUpdate, false, prefs, false));

            // Set after the wall's load, so it replaces any mulling workflow the serialization
            // restored.
            oAWindowGroup.MullingWorkflow = ((MullingWorkflows)MullingWorkflows.Solar);

            // The wall gets a back-reference to this room and is appended; existing walls are
            // kept, so loading twice into one room doubles the walls.
            oAWindowGroup.Room = this;
            Walls.Add(oAWindowGroup);


        }

        // Closes the messages root so the returned string is a complete element even when no
        // errors were written.
        writer.WriteEndElement();
        writer.Flush();
        writer.Close();

        return builder.ToString();
    }

    //For Change PK
    /// <summary>
    /// Calculate Room HashCode using Serialization
    /// </summary>
    public string CalculateHashCode(bool lookAtWrapUnitSeparately, int pkVersion, ref int hashSourceSize)
    {
        // Hashes the hash-mode serialization, which omits ID and version data; hashSourceSize
        // returns its length in characters, and the hash type version is taken from the quote
        // found through the first wall.
        string serialization = this.GetSerialization(true, pkVersion);
        hashSourceSize = serialization.Length;
        return WebCommon.Encryption.Hash.CalculateQuoteHashAsText(serialization,
                                WebCommon.QuoteHashCodeType.UnitConfiguration,
                                clsQuotation.GetQuoteHashTypeVersion(this.GetQuote()));
    }
    /// <summary>
    /// Gets the quote that contains the room
    /// </summary>
    /// <returns></returns>
    public clsQuotation GetQuote()
    {
        // A room with no Walls list, or an empty one, returns null.
        if ((Walls != null) && (Walls.Count > 0) && (Walls[0] != null))
        {
            // The quote comes from the first wall, not from the Quote property's own field on this
            // room.
            return Walls[0].Quote;
        }

        return null;
    }

    /// <summary>
    /// Copies the room's default settings onto a wall
    /// </summary>
    /// <param name="windowGroup"></param>
    protected void SetWallDefaultData(AWindowGroup windowGroup)
    {
        // Copies the room's stored defaults onto a wall; ParadigmPlusAppConfig,
        // paradigmPerformanceList, PropertyBag, PricingVersion, MarkupDate, DebugMode and Quote
        // are not copied here and reach walls only through their setters while the wall is already
        // in Walls.
        windowGroup.AvailableDiscountInfos = m_oAvailableDiscountInfos;
        windowGroup.AvailablePromotions = m_oAvailablePromotions;
        windowGroup.WarrantiesAvailable = m_lWarrantiesAvailable;
        windowGroup.CallConfiguratorOnQtyChange = m_bCallConfiguratorOnQtyChange;
        windowGroup.CanGenerateBOM = m_bCanGenerateBOM;
        windowGroup.ScreensRequired = m_bScreensRequired;
        windowGroup.Quantity = m_fQuantity;
        windowGroup.FromQuoteTemplate = m_bFromQuoteTemplate;
        windowGroup.CommentRoomField = m_sCommentRoomField;
        windowGroup.RapidResponseReasonID = m_iRapidResponseReasonID;
        windowGroup.NeedsExtraServerProcessing = m_bNeedsExtraServerProcessing;
        windowGroup.ShortDescription = m_sShortDescription;
        windowGroup.BrokenOutDescriptions = m_oBrokenOutDescriptionList;
        windowGroup.BaseNumber = m_iBaseNumber;
        windowGroup.DrawEntireUnitDimensions = m_bDrawEntireUnitDimensions;
        // GrowSize has no room-level field and is always turned off for walls given the room
        // defaults.
        windowGroup.GrowSize = false;
    }

    #endregion

    #region Properties

    /// <summary>
    /// Set Available Discounts
    /// </summary>
    public DiscountInfoList AvailableDiscountInfos
    {
        get
        {
            return m_oAvailableDiscountInfos;
        }
        set
        {
            // Every setter in this region follows this order: store the value, then push it to
            // each wall currently in Walls; Walls must be non-null, and walls added later get the
            // value only through SetWallDefaultData.
            m_oAvailableDiscountInfos = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.AvailableDiscountInfos = m_oAvailableDiscountInfos;
            }
        }
    }

    /// <summary>
    /// Set Available Promotions
    /// </summary>
    public PromotionList AvailablePromotions
    {
        get
        {
            return m_oAvailablePromotions;
        }
        set
        {
            // Applied to existing walls at once and to new walls through SetWallDefaultData.
            m_oAvailablePromotions = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.AvailablePromotions = m_oAvailablePromotions;
            }
        }
    }

    /// <summary>
    /// Set Available Warranties
    /// </summary>
    public WarrantyList WarrantiesAvailable
    {
        get
        {
            return m_lWarrantiesAvailable;
        }
        set
        {
            // The same warranty list reference is given to every wall.
            m_lWarrantiesAvailable = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.WarrantiesAvailable = m_lWarrantiesAvailable;
            }
        }
    }

    /// <summary>
    /// Set config info
    /// </summary>
    public ParadigmPlusAppConfig ParadigmPlusAppConfig
    {
        get { return m_oParadigmPlusAppConfig; }
        set
        {
            // Not part of SetWallDefaultData, so a wall added after this is set does not receive
            // it from the room.
            m_oParadigmPlusAppConfig = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.ParadigmPlusAppConfig = m_oParadigmPlusAppConfig;
            }
        }
    }

    /// <summary>
    /// Set config info
    /// </summary>
    public ParadigmPerformanceList paradigmPerformanceList
    {
        get { return m_oParadigmPerformanceList; }
        set
        {
            // Like ParadigmPlusAppConfig, this reaches only walls present when it is set.
            m_oParadigmPerformanceList = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.paradigmPerformanceList = m_oParadigmPerformanceList;
            }
        }
    }

    /// <summary>
    /// Set the Property Bag
    /// </summary>
    public Hashtable PropertyBag
    {
        get { return m_htPropertyBag; }
        set
        {
            // Each wall is handed the same Hashtable reference as the room.
            m_htPropertyBag = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.PropertyBag = m_htPropertyBag;
            }
        }
    }

    /// <summary>
    /// Set whether to use the current version or a frozen one
    /// </summary>
    public PricingVersions PricingVersion
    {
        get { return m_ePricingVersion; }
        set
        {
            // Reaches only walls present at the time of setting; SetWallDefaultData does not copy
            // it.
            m_ePricingVersion = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.PricingVersion = m_ePricingVersion;
            }
        }
    }

    /// <summary>
    /// Set the current date for markup calculation
    /// </summary>
    public DateTime MarkupDate
    {
        get { return m_dtMarkupDate; }
        set
        {
            // Walls added later keep their own markup date, because only this setter copies it.
            m_dtMarkupDate = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.MarkupDate = m_dtMarkupDate;
            }
        }
    }

    /// <summary>
    /// Set whether or not debug mode is being used
    /// </summary>
    public bool DebugMode
    {
        get { return m_bDebugMode; }
        set
        {
            // Applied only to walls that exist when the mode changes.
            m_bDebugMode = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.DebugMode = m_bDebugMode;
            }
        }
    }

    /// <summary>
    /// Run configurator on quantity change?
    /// </summary>
    public bool CallConfiguratorOnQtyChange
    {
        get { return m_bCallConfiguratorOnQtyChange; }
        set
        {
            // Also copied into walls created by LoadSerialization before they load.
            m_bCallConfiguratorOnQtyChange = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.CallConfiguratorOnQtyChange = m_bCallConfiguratorOnQtyChange;
            }
        }
    }

    /// <summary>
    /// Informs the window group whether or not BOM generation is allowed for this WindowGroup
    /// </summary>
    public bool CanGenerateBOM
    {
        get { return m_bCanGenerateBOM; }
        set
        {
            // Also seeded into loaded walls, so turning it off before loading keeps BOM generation
            // off for them.
            m_bCanGenerateBOM = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.CanGenerateBOM = m_bCanGenerateBOM;
            }
        }
    }

    /// <summary>
    /// Does construction require screens
    /// </summary>
    public bool ScreensRequired
    {
        get { return m_bScreensRequired; }
        set
        {
            // Copied to present walls, to new walls through SetWallDefaultData, and to loaded
            // walls.
            m_bScreensRequired = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.ScreensRequired = m_bScreensRequired;
            }
        }
    }

    /// <summary>
    /// Can set the quantity
    /// </summary>
    public float Quantity
    {
        get { return m_fQuantity; }
        set
        {
            // Pushes the room quantity to every wall, e.g. setting 3 makes each wall's Quantity 3.
            m_fQuantity = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.Quantity = m_fQuantity;
            }
        }
    }

    /// <summary>
    /// Indicates that the wall was loaded from a quote template
    /// </summary>
    public bool FromQuoteTemplate
    {
        get { return m_bFromQuoteTemplate; }
        set
        {
            // Copied to walls by this setter, SetWallDefaultData and LoadSerialization.
            m_bFromQuoteTemplate = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.FromQuoteTemplate = m_bFromQuoteTemplate;
            }
        }
    }

    /// <summary>
    /// Can get or set the comment room field
    /// </summary>
    public string CommentRoomField
    {
        get { return m_sCommentRoomField; }
        set
        {
            // Reaches new walls through SetWallDefaultData but is not seeded into walls created by
            // LoadSerialization.
            m_sCommentRoomField = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.CommentRoomField = m_sCommentRoomField;
            }
        }
    }
    /// <summary>
    /// RapidResponseReasonID property
    /// </summary>
    public int RapidResponseReasonID
    {
        get { return m_iRapidResponseReasonID; }
        set
        {
            // Also copied to loaded walls before their serialization is read.
            m_iRapidResponseReasonID = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.RapidResponseReasonID = m_iRapidResponseReasonID;
            }
        }
    }

    /// <summary>
    /// Quote being acted on
    /// </summary>
    public clsQuotation Quote
    {
        get { return m_oQuote; }
        set
        {
            // Stored here and pushed to walls, while GetQuote reads the first wall's Quote instead
            // of this field.
            m_oQuote = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.Quote = m_oQuote;
            }
        }
    }

    /// <summary>
    /// Does the wall need extra processing done on the server
    /// </summary>
    public bool NeedsExtraServerProcessing
    {
        get { return m_bNeedsExtraServerProcessing; }
        set
        {
            // Also seeded into walls created by LoadSerialization.
            m_bNeedsExtraServerProcessing = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.NeedsExtraServerProcessing = m_bNeedsExtraServerProcessing;
            }
        }
    }

    /// <summary>
    /// Get and Set the Short Description for the room
    /// </summary>
    public string ShortDescription
    {
        get { return m_sShortDescription; }
        set
        {
            // Not seeded into loaded walls; they get it only if this is set after loading.
            m_sShortDescription = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.ShortDescription = m_sShortDescription;
            }
        }
    }

    /// <summary>
    /// Get or Set the Broken out descriptions
    /// </summary>
    public List<clsBrokenOutDescription> BrokenOutDescriptions
    {
        get { return m_oBrokenOutDescriptionList; }
        set
        {
            // The same list instance becomes every wall's BrokenOutDescriptions.
            m_oBrokenOutDescriptionList = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.BrokenOutDescriptions = m_oBrokenOutDescriptionList;
            }
        }
    }

    /// <summary>
    /// Get or Set the Base number for the room
    /// </summary>
    public int BaseNumber
    {
        get { return m_iBaseNumber; }
        set
        {
            // LoadSerialization reads this property when seeding each loaded wall's BaseNumber.
            m_iBaseNumber = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.BaseNumber = m_iBaseNumber;
            }
        }
    }

    /// <summary>
    /// Draws the entire unit dimensions?
    /// </summary>
    public bool DrawEntireUnitDimensions
    {
        get { return m_bDrawEntireUnitDimensions; }
        set
        {
            // Reaches new walls through SetWallDefaultData but is not copied into walls created by
            // LoadSerialization.
            m_bDrawEntireUnitDimensions = value;
            foreach (AWindowGroup wg in Walls)
            {
                wg.DrawEntireUnitDimensions = m_bDrawEntireUnitDimensions;
            }
        }
    }

    #endregion
}
