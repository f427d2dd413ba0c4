/*
 * Models a room as a list of walls (window groups) whose names are keyed by wall index, plus
 * questions, limitation errors, report values and drawing containers. Drawing runs each wall's
 * DrawMe and then the library's DrawRoom. Output lands in prime containers that GetPC chooses: the
 * primary one, or a lazily created one per drawing section number. Question changes snapshot the
 * question, apply the new answer, and then call the library's before and after hooks.
 * CalcAllLimitations merges room-level limitations from the library with each wall's limitations,
 * tagging the latter with their source wall. Every container shares the room's ID.
 */
using System;
using System.Collections.Generic;
using DorroTo.RenderControl.Primes;
using System.Xml;
using System.Collections;
using ZALDETIA.PKError;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
    public class Room : ARoom
    {
        private IDataAccess m_oDA;
        private MIREVELLibrary m_oLibraryObject;

        /// <summary>
        /// Also the ID of every prime container; the ID setter and GetPC keep them in step.
        /// </summary>
        private Guid m_gID; 
        private WindowGroupList m_oWalls;
        private QuestionList m_oRoomQuestionList;
        /// <summary>
        /// Keys are indexes into Walls, assigned by CreateWall. ClearAllData empties both together
        /// so keys and indexes stay aligned.
        /// </summary>
        private Dictionary<int, String> m_dWallNames;
        private Boolean m_bWallNamesReadOnly;
        private String m_sRoomStyle;
        private LimitationList m_oLimitationErrorList;
        private clsNameValueList m_alReportValues;

        private PrimeContainer m_oPC;
        /// <summary>
        /// Per-section containers keyed by DrawMeNumber; null until GetPC first needs a secondary
        /// container.
        /// </summary>
        private Dictionary<Int32, PrimeContainer> m_lPCs;

        /// <summary>
        /// A fresh GUID is created per room and given to the primary container, which is marked
        /// TopOrder.
        /// </summary>
        public Room() : base()
        {
            m_gID = System.Guid.NewGuid();
            m_oPC = new PrimeContainer();
            m_oPC.ID = m_gID;
            m_oPC.TopOrder = true;
            m_oWalls = new WindowGroupList();
            m_oRoomQuestionList = new QuestionList();
            m_dWallNames = new Dictionary<int, string>();
            m_bWallNamesReadOnly = false;
            m_sRoomStyle = string.Empty;
            m_oLimitationErrorList = new LimitationList();
            m_alReportValues = new clsNameValueList();
        }

        public override IDataAccess DataAccess
        {
            get{ return m_oDA; }
            set{ m_oDA = value; }
        }

        public override MIREVELLibrary LibraryObject
        {
            get { return m_oLibraryObject; }
            set { m_oLibraryObject = value; }
        }

        public override Guid ID
        {
            get
            {
                return m_gID;
            }
            // Pushes the new ID to the primary container and to every secondary container that
            // exists. Containers created later pick it up in GetPC.
            set
            {
                m_gID = value;
                m_oPC.ID = value;
                if (m_lPCs != null)
                {
                    foreach (PrimeContainer oPC in m_lPCs.Values)
                    {
                        oPC.ID = value;
                    }
                }
            }
        }

        public override WindowGroupList Walls
        {
            get
            {
                return m_oWalls;
            }
            set
            {
                m_oWalls = value;
            }
        }

        public override QuestionList RoomQuestions
        {
            get
            {
                return m_oRoomQuestionList;
            }
            set
            {
                m_oRoomQuestionList = value;
            }
        }

        public sealed override clsNameValueList ReportValues
        {
            get
            {
                return m_alReportValues;
            }
            set
            {
                m_alReportValues = value;
            }
        }

        public override Dictionary<int, String> WallNames
        {
            get
            {
                return m_dWallNames;
            }
            set
            {
                m_dWallNames = value;
            }
        }

        public override Boolean WallNamesReadOnly
        {
            get
            {
                return m_bWallNamesReadOnly;
            }
            set
            {
                m_bWallNamesReadOnly = value;
            }
        }

        public override String RoomStyle
        {
            get
            {
                return m_sRoomStyle;
            }
            set
            {
                m_sRoomStyle = value;
            }
        }

        public sealed override LimitationList LimitationErrors
        {
            set
            {
                m_oLimitationErrorList = value;
            }
            get
            {
                return m_oLimitationErrorList;
            }
        }

        /// <summary>
        /// Only walls and wall names are cleared; questions, limitation errors, report values and
        /// containers are kept.
        /// </summary>
        public sealed override void ClearAllData()
        {
            Walls.Clear();
            WallNames.Clear();
        }

        public sealed override PrimeContainer oPC
        {
            get { return m_oPC; }
            set
            { 
                m_oPC = value; 
            }
        }

        /// <summary>
        /// A null section, a section flagged DrawsIntoPrimaryPC, or DrawMeNumber 0 all map to the
        /// primary container. For example, DrawMeNumber 2 creates a container with the room's ID on
        /// the first call and returns that same instance on later calls.
        /// </summary>
        public sealed override PrimeContainer GetPC(DrawingSection ds)
        {
            if ((ds == null) || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0)
                return m_oPC;
            else
            {
                if (m_lPCs == null)
                    m_lPCs = new Dictionary<Int32, PrimeContainer>(4);

                PrimeContainer oPC = null;

                // A container already found is returned as is, so the empty branch is intended.
                if (m_lPCs.TryGetValue(ds.DrawMeNumber, out oPC))
                { }
                else
                {
                    oPC = new PrimeContainer();
                    oPC.ID = m_gID;
                    m_lPCs.Add(ds.DrawMeNumber, oPC);
                }

                return oPC;
            }
        }

        /// <summary>
        /// Always redraws walls and room, then returns a list that holds only the primary
        /// container.
        /// </summary>
        public override ArrayList GetPrimeContainers()
        {
            DrawMe();
            ArrayList al = new ArrayList();
            al.Add(m_oPC);
            return al;
        }
        /// <summary>
        /// With DoDraw false the containers are returned as last drawn. The list is empty only when
        /// the primary container has been set to null through oPC.
        /// </summary>
        public sealed override ArrayList GetPrimeContainers(DrawingSection ds, Boolean DoDraw, Boolean DrawWalls)
        {
            if (DoDraw)
            {
                DrawMe(ds, DrawWalls);
            }
            ArrayList al = new ArrayList();
            PrimeContainer oPC = GetPC(ds);
            if (oPC != null)
            {
                al.Add(oPC);
            }
            return al;
        }

        public sealed override void DrawAllWalls()
        {
            foreach (AWindowGroup wg in m_oWalls)
            {
                wg.DrawMe();
            }
        }

        /// <summary>
        /// Walls draw first, then the library draws the room; without a library only the walls are
        /// drawn.
        /// </summary>
        public override void DrawMe()
        {
            DrawAllWalls();
            if (LibraryObject != null)
            {
                LibraryObject.DrawRoom(this, null);
            }
        }

        public sealed override void DrawMe(DrawingSection ds, Boolean DrawWalls)
        {
            if (DrawWalls)
            {
                DrawAllWalls();
            }
            if (LibraryObject != null)
            {
                LibraryObject.DrawRoom(this, ds);
            }
        }

        /// <summary>
        /// Returns -1 for null or empty XML or when the root has no PKVersion attribute; for
        /// example, a root with PKVersion="3" gives 3. Malformed XML or a non-integer attribute
        /// throws.
        /// </summary>
        public static int GetUnitPKVersion(string sXML)
        {
            int nPKVersion = -1;

            if (sXML != null && sXML.Length > 0)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sXML);
                if (doc.DocumentElement.Attributes["PKVersion"] != null)
                { nPKVersion = int.Parse(doc.DocumentElement.Attributes["PKVersion"].Value); }
            }

            return nPKVersion;
        }


        /// <summary>
        /// The wall comes from the data access, is linked back to this room and gets default data
        /// before it is added. Its name is stored under its new index, so with two walls present
        /// the new wall is index 2. Add throws if that index already has a name.
        /// </summary>
        public override AWindowGroup CreateWall(string WallName)
        {
            AWindowGroup w = (AWindowGroup)m_oDA.GetWindowGroupStandardObject();
            w.Room = (ARoom)this;

            SetWallDefaultData(w);

            Walls.Add(w);
            WallNames.Add(Walls.Count - 1, WallName);

            return w;
        }

        /// <summary>
        /// These obsolete overloads record the change as answered by the user.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackQuestionChange(Question question, string sAnswer)
        {
            TrackQuestionChange(question, sAnswer, AnsweredBy.User);
        }
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackQuestionChange(Question question, Answer answer)
        {
            TrackQuestionChange(question, answer, AnsweredBy.User);
        }
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackQuestionChange(Question question, float fAnswer)
        {
            TrackQuestionChange(question, fAnswer, AnsweredBy.User);
        }             
        
        /// <summary>
        /// The clone taken before any change is handed to both hooks as the prior state. If the
        /// answer lookup throws, the exception is swallowed, the question is left unchanged, and
        /// the hooks still run.
        /// </summary>
        public override void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy)
        {
            Question oqBefore = (Question)question.Clone();

            try
            {
                question.CurrentAnswer = question.Answers[answer.ID];
                question.AnsweredBy = answeredBy;
            }
            catch
            {
            }

            // Both hooks run after the new value is already set, before-hook first;
            // m_oLibraryObject must be set or this throws.
            m_oLibraryObject.BeforeRoomQuestionChange(this, question, oqBefore);
            m_oLibraryObject.AfterRoomQuestionChange(this, question, oqBefore);
        }

        /// <summary>
        /// Same snapshot, set and hook sequence for a string answer, but without the try block.
        /// </summary>
        public override void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy)
        {
            Question oqBefore = (Question)question.Clone();
            question.CurrentStringValue = stringvalue;
            question.AnsweredBy = answeredBy;
            m_oLibraryObject.BeforeRoomQuestionChange(this, question, oqBefore);
            m_oLibraryObject.AfterRoomQuestionChange(this, question, oqBefore);
        }

        public override void TrackQuestionChange(Question question, float fAnswer, AnsweredBy answeredBy)
        {
            Question oqBefore = (Question)question.Clone();
            question.CurrentFloatValue = fAnswer;
            question.AnsweredBy = answeredBy;
            m_oLibraryObject.BeforeRoomQuestionChange(this, question, oqBefore);
            m_oLibraryObject.AfterRoomQuestionChange(this, question, oqBefore);
        }

        /// <summary>
        /// Defaults to every wall, wall-level checks included, with PK logic run.
        /// </summary>
        public sealed override ArrayList CalcAllLimitations()
        {
            return CalcAllLimitations(null);
        }

        public sealed override ArrayList CalcAllLimitations(AWindowGroup oWG)
        {
            return CalcAllLimitations(oWG, false, true);
        }

        /// <summary>
        /// The library computes room-level limitations first. An exception that
        /// clsPKError.HandleError accepts is swallowed, and any other is rethrown with its stack
        /// intact. Room entries come first in the result, then wall entries in wall-index order. A
        /// non-null oWG limits wall checks to that exact instance.
        /// </summary>
        public sealed override ArrayList CalcAllLimitations(AWindowGroup oWG, Boolean RoomLevelOnly, Boolean RunPKLogic)
        {
            ArrayList alLimitations = new ArrayList();

            try
            {
                LibraryObject.CalcRoomLimitations(this);
            }
            catch (Exception ex)
            {
                if (clsPKError.HandleError(ex))
                { }
                else
                { throw; }
            }
            foreach (Limitations oLimit in LimitationErrors)
            {
                alLimitations.Add(oLimit);
            }
            if (!RoomLevelOnly)
            {
                // w serves as both the Walls index and the WallNames key.
                Int32 w = 0;
                for (w = 0; w < (Walls.Count); w++)
                {
                    AWindowGroup owg = Walls[w];
                    if (oWG == null || owg == oWG)
                    {
                        // A wall without window sets is skipped so the remaining walls are still checked.
                        if (owg.WindowSets.Count == 0)
                        { }
                        else
                        {
                            // The first three flags are passed as false and only RunPKLogic is
                            // forwarded.
                            foreach (Limitations oLimit in owg.CalcAllLimitations(false, false, false, RunPKLogic))
                            {
                                // A wall with no stored name gets an empty one.
                                WallSourceInfo wsi = new WallSourceInfo(owg, WallNames.ContainsKey(w) ? WallNames[w] : "", w);

                                // Every wall limitation gets the source wall, its name and its
                                // index, replacing any SourceInfo it had; room-level entries keep
                                // their own.
                                oLimit.SourceInfo = wsi;

                                alLimitations.Add(oLimit);
                            }
                        }

                    }
                }
            }
            return alLimitations;
        }
    }
}
