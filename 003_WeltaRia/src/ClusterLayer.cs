/*
 * Keeps one cluster piece for each layer of a prime container, together with the container's ID, a
 * name and the first layer's color. GetSerialization writes the ID, name and color, then each
 * piece's own XML under ClusterPieces. LoadSerialization reads these back, finds the supplied
 * container whose ID matches, and loads each piece against that container's layers.
 */
using System;
using System.Text;
using System.Collections;
using System.Drawing;
using System.Xml;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    /// <summary>
    /// 輔助用藍圖上規劃出矩陣的類別
    /// </summary>
    public class ClusterLayer : AClusterLayer
    {
        #region Private Variables
        /// <summary>
        /// Equals the container's ID. On load it is used to find and re-link the matching
        /// container.
        /// </summary>
        private Guid m_oLayerID;
        private PrimeContainer m_oPC;
        private ClusterPieceList m_alClusters;
        private Color m_oColor;
        private String m_sName;

        #endregion Private Variables

        #region Serialization Section
        private const int SerializationVersion = 0;
        #endregion Serialization Section

        #region Constructor And Destructor
        public ClusterLayer(PrimeContainer primeContainer):base()
        {
            // A null container leaves every field at its default, including a null piece list. The
            // parameterless constructor relies on this before LoadSerialization fills the object.
            if (primeContainer == null) return;

            m_alClusters = new ClusterPieceList();
            m_sName = primeContainer.sName;
            // Expects at least one layer. An unnamed container takes its first layer's name, so
            // the cluster layer and the container share that name.
            if (primeContainer.sName.Length <= 0)
            {
                m_sName = ((LayerContainer)primeContainer.oLayers[0]).sLayerName;
                primeContainer.sName = m_sName;
            }
            m_oColor = ((LayerContainer)primeContainer.oLayers[0]).color;
            m_oPC = primeContainer;
            m_oLayerID = primeContainer.ID;
            // Creates one piece per layer, in layer order.
            for (int i = 0; i < primeContainer.oLayers.Count; i++)
                m_alClusters.Add(new ClusterPiece((LayerContainer)(primeContainer.oLayers[i])));
        }
        public ClusterLayer()
            : this(null)
        { }

        #endregion Constructor And Destructor

        #region Interface Functions
        public override String GetSerialization()
        {
            StringBuilder loRet = new StringBuilder();
            //創一個xmlwriter，就如同visual studio中的controller，用來連接IO和sb
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(loRet, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ClusterLayer");
            // The version is written as an attribute but is not read back on load.
            writer.WriteAttributeString("Version", SerializationVersion.ToString());

            writer.WriteStartElement("LayerID");
            writer.WriteAttributeString("Value", m_oLayerID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteAttributeString("Value", m_sName);
            writer.WriteEndElement();

            writer.WriteStartElement("Color");
            writer.WriteAttributeString("Value", MyUtility.Color2ACI(m_oColor));
            writer.WriteEndElement();

            // Pieces are written in list order. LoadSerialization rebuilds them from the child
            // nodes in the same order.
            writer.WriteStartElement("ClusterPieces");
            foreach (ClusterPiece c in m_alClusters)
                writer.WriteRaw(c.GetSerialization());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return loRet.ToString();

        }

        /// <summary>
        /// Returns an empty string on success. On any failure it returns the exception text without
        /// logging it.
        /// </summary>
        public sealed override String LoadSerialization(XmlNode clusterlayernode, ArrayList alPrimeContainers)
        {
            try
            {
                XmlNode tmp = clusterlayernode.SelectSingleNode("LayerID");
                m_oLayerID = new Guid(MyUtility.GetAttrValue(tmp, 0));
                // If no container ID matches, the container keeps its previous value, and the
                // pieces below are loaded against that container's layers.
                foreach (PrimeContainer oPC in alPrimeContainers)
                {
                    if (oPC.ID.Equals(m_oLayerID))
                    {
                        m_oPC = oPC;
                        break;
                    }
                }
                tmp = clusterlayernode.SelectSingleNode("Name");
                m_sName = MyUtility.GetAttrValue(tmp, 0);
                tmp = clusterlayernode.SelectSingleNode("Color");
                m_oColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(tmp, 0));

                tmp = clusterlayernode.SelectSingleNode("ClusterPieces");
                // Replaces any existing piece list, then adds one piece per child node.
                m_alClusters = new ClusterPieceList();
                foreach (XmlNode node in tmp.ChildNodes)
                {
                    ClusterPiece o = new ClusterPiece();
                    o.LoadSerialization(node, m_oPC.oLayers);
                    m_alClusters.Add(o);
                }

            }
            catch (System.Exception e)
            {
                return e.ToString();
            }

            return "";

        }
        #endregion Interface Functions

        #region Properties
        public override Guid LayerID
        {
            get { return m_oLayerID; }
            set { m_oLayerID = value; }
        }

        public override ClusterPieceList Pieces
        {
            get
            {
                return this.m_alClusters;
            }
            set
            {
                this.m_alClusters = value;
            }
        }

        public override String Name
        {
            get
            {
                return this.m_sName;
            }
            set
            {
                this.m_sName = value;
            }
        }

        public override Color LayerColor
        {
            get
            {
                return this.m_oColor;
            }
            set
            {
                this.m_oColor = value;
            }
        }
        #endregion Properties
    }
}
