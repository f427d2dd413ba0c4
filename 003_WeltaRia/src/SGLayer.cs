/*
 * Holds one layer of glass pieces built from a PrimeContainer: each sublayer becomes an SGPiece.
 * The layer keeps running totals of piece area and piece box area, along with the area and
 * perimeter of the container's limits. AddPiece and RemovePiece adjust those totals and recompute
 * limits, box area and perimeter. GetSerialization writes the values and each piece's own XML into
 * an SGLayer element. LoadSerialization reads them back, reattaching the container whose ID
 * matches LayerID from a supplied list and passing that container's layers to each piece's loader.
 */
using System;
using System.Xml;
using System.Collections;
using System.Text;
using System.Globalization;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    public class SGLayer : ASGLayer
    {
        #region Member Variables

        // serialization version: numbering is independant of the enclosing ASGLayer and ASGPart serializations
        private const int SerializationVersion = 0;

        /// <summary>
        /// Holds the container's ID, which LoadSerialization uses as the key to find m_oPC again.
        /// </summary>
        private Guid m_oLayerID;
        private SGPieceList m_alPieces;
        private string m_sName;
        private float m_fTotalGlassArea;
        private float m_fTotalGlassBoxArea;
        private float m_fBoxArea, m_fBoxPerimeter;
        private PrimeContainer m_oPC;
        #endregion

        #region constructors
        /// <summary>
        /// With no container, the ID stays Guid.Empty and both m_alPieces and m_oPC stay null until
        /// they are set or loaded.
        /// </summary>
        public SGLayer()
            : this((PrimeContainer)null)
        { }

        public SGLayer(PrimeContainer primeContainer)
        {
            this.m_oLayerID = Guid.Empty;
            if (primeContainer == null)
                return;
            this.m_oPC = primeContainer;
            this.m_oLayerID = primeContainer.ID;
            // Box figures come from the container limits. For example, 10 by 4 gives an area of 40
            // and a perimeter of 28.
            m_fBoxArea = primeContainer.Limits.Width * primeContainer.Limits.Height;
            m_fBoxPerimeter = 2 * (primeContainer.Limits.Width + primeContainer.Limits.Height);
            m_alPieces = new SGPieceList();

            this.m_sName = primeContainer.sName;
            // An unnamed container takes its name from its first layer's name, cut before the
            // first "_", or the whole layer name when it has no "_". The name is also written back
            // to the container.
            if (primeContainer.sName.Length <= 0 && primeContainer.oLayers.Count > 0)
            {
                // An unnamed container takes its layer name cut before the first "_", so a layer
                // named "A_1" gives "A".
                int i = ((LayerContainer)primeContainer.oLayers[0]).sLayerName.IndexOf("_");
                if (i < 0)
                    i = ((LayerContainer)primeContainer.oLayers[0]).sLayerName.Length;
                this.m_sName = ((LayerContainer)primeContainer.oLayers[0]).sLayerName.Substring(0, i);
                primeContainer.sName = this.m_sName;
            }

            // add glasses to list of pieces
            this.m_fTotalGlassArea = 0;
            this.m_fTotalGlassBoxArea = 0;

            // A container with no layers keeps an empty piece list and zero totals.
            if (primeContainer.oLayers.Count <= 0)
                return;
            
            for (int i = 0; i < primeContainer.oLayers.Count; i++)
            {
                // Pieces are added in layer order, so index i in m_alPieces matches layer i, and
                // the totals are read through that index.
                this.m_alPieces.Add(new SGPiece((LayerContainer)primeContainer.oLayers[i]));
                this.m_fTotalGlassArea += this.m_alPieces[i].Area;
                this.m_fTotalGlassBoxArea += this.m_alPieces[i].BoxArea;
            }
            
        }
        #endregion

        #region public methods
        /// <summary>
        /// Needs m_alPieces and m_oPC to be set, as they are after construction from a container or
        /// after loading. Box area and perimeter are recomputed from m_oPC's limits after
        /// RecalculateLimits.
        /// </summary>
        public override void AddPiece(ASGPiece Piece)
        {
            this.m_alPieces.Add(Piece);
            this.m_fTotalGlassArea += Piece.Area;
            this.m_fTotalGlassBoxArea += Piece.BoxArea;
            PrimeHelper.RecalculateLimits(this.m_oPC, false);
            m_fBoxArea = this.m_oPC.Limits.Width * this.m_oPC.Limits.Height;
            m_fBoxPerimeter = 2 * (this.m_oPC.Limits.Width + this.m_oPC.Limits.Height);
        }
        /// <summary>
        /// Removes the first piece whose ID matches, subtracts its areas, refreshes the box figures
        /// and returns the piece. When nothing matches, it returns null and leaves the totals
        /// unchanged.
        /// </summary>
        public override ASGPiece RemovePiece(Guid RemoveID)
        {
            for (int counter = 0; counter < this.m_alPieces.Count; counter++)
            {
                ASGPiece alPiece = this.m_alPieces[counter];
                if (alPiece.ID.Equals(RemoveID))
                {
                    this.m_alPieces.RemoveAt(counter);
                    this.m_fTotalGlassArea -= alPiece.Area;
                    this.m_fTotalGlassBoxArea -= alPiece.BoxArea;
                    PrimeHelper.RecalculateLimits(m_oPC, false);
                    m_fBoxArea = this.m_oPC.Limits.Width * this.m_oPC.Limits.Height;
                    m_fBoxPerimeter = 2 * (this.m_oPC.Limits.Width + this.m_oPC.Limits.Height);
                    return alPiece;
                }
            }
            return null;
        }
        /// <summary>
        /// Numbers are written with the invariant culture, and each piece's XML is inserted raw
        /// inside the SGPieces element.
        /// </summary>
        public override string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("SGLayer");
            xmlWriter.WriteAttributeString("Version", SGLayer.SerializationVersion.ToString());
        
            IFormatProvider ifp = CultureInfo.InvariantCulture;

            // LayerID
            xmlWriter.WriteStartElement("LayerID");
            xmlWriter.WriteAttributeString("Value", this.m_oLayerID.ToString());
            xmlWriter.WriteEndElement();

            // Name
            xmlWriter.WriteStartElement("Name");
            xmlWriter.WriteAttributeString("Value", this.m_sName);
            xmlWriter.WriteEndElement();

            // TotalGlassArea
            xmlWriter.WriteStartElement("TotalGlassArea");
            xmlWriter.WriteAttributeString("Value",
                this.m_fTotalGlassArea.ToString(ifp));
            xmlWriter.WriteEndElement();

            // TotalGlassBoxArea
            xmlWriter.WriteStartElement("TotalGlassBoxArea");
            xmlWriter.WriteAttributeString("Value",
                this.m_fTotalGlassBoxArea.ToString(ifp));
            xmlWriter.WriteEndElement();

            // BoxArea
            xmlWriter.WriteStartElement("BoxArea");
            xmlWriter.WriteAttributeString("Value",
                this.m_fBoxArea.ToString(ifp));
            xmlWriter.WriteEndElement();

            // BoxPerimeter
            xmlWriter.WriteStartElement("BoxPerimeter");
            xmlWriter.WriteAttributeString("Value",
                this.m_fBoxPerimeter.ToString(ifp));
            xmlWriter.WriteEndElement();

            // SGPieces
            xmlWriter.WriteStartElement("SGPieces");
            foreach (SGPiece oPiece in this.m_alPieces)
            {
                xmlWriter.WriteRaw(oPiece.GetSerialization());
            }
            xmlWriter.WriteEndElement();


            xmlWriter.WriteEndElement(); //SGLayer
            xmlWriter.Flush();
            xmlWriter.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Returns "" on success or the exception text on any failure; values read before a failure
        /// stay assigned. TotalGlassArea and TotalGlassBoxArea are skipped when absent, while the
        /// other elements are read without that check.
        /// </summary>
        public sealed override string LoadSerialization(XmlNode sglayernode, ArrayList alPrimeContainers)
        {
            IFormatProvider ifp = CultureInfo.InvariantCulture;

            try
            {
                XmlNode xmlnNode;

                // load a general culture of the serialization is they are different from the Invariant Culture
                if (sglayernode.Attributes != null)
                {
                    // A CultureInfo attribute on the node overrides the invariant culture for
                    // every number read below.
                    xmlnNode = sglayernode.Attributes.GetNamedItem("CultureInfo");
                    if (xmlnNode != null)
                    {
                        ifp = new CultureInfo(xmlnNode.Value, true);
                    }
                }

                // LayerID
                xmlnNode = sglayernode.SelectSingleNode("LayerID");
                m_oLayerID = new Guid(MyUtility.GetAttrValue(xmlnNode, 0));

                // When no container matches the ID, m_oPC keeps its previous value, and the piece
                // loop below reads m_oPC.oLayers.
                foreach (PrimeContainer oPrimeContainer in alPrimeContainers)
                {
                    if (oPrimeContainer.ID.Equals(m_oLayerID))
                    {
                        m_oPC = oPrimeContainer;
                        break;
                    }
                }

                // Name
                xmlnNode = sglayernode.SelectSingleNode("Name");
                m_sName = MyUtility.GetAttrValue(xmlnNode, 0);

                // TotalGlassArea
                xmlnNode = sglayernode.SelectSingleNode("TotalGlassArea");
                if (xmlnNode != null)
                {
                    m_fTotalGlassArea = Convert.ToSingle(MyUtility.GetAttrValue(xmlnNode, 0), ifp);
                }

                // TotalGlassBoxArea
                xmlnNode = sglayernode.SelectSingleNode("TotalGlassBoxArea");
                if (xmlnNode != null)
                {
                    m_fTotalGlassBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(xmlnNode, 0), ifp);
                }

                // BoxArea
                xmlnNode = sglayernode.SelectSingleNode("BoxArea");
                m_fBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(xmlnNode, 0), ifp);

                // BoxPerimeter
                xmlnNode = sglayernode.SelectSingleNode("BoxPerimeter");
                m_fBoxPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(xmlnNode, 0), ifp);

                // SGPieces
                xmlnNode = sglayernode.SelectSingleNode("SGPieces");
                // Any existing pieces are replaced by a fresh list filled only from the XML.
                m_alPieces = new SGPieceList();

                foreach (XmlNode xmlnNodePiece in xmlnNode.ChildNodes)
                {
                    SGPiece oSGPiece = new SGPiece();
                    oSGPiece.LoadSerialization(xmlnNodePiece, m_oPC.oLayers);
                    m_alPieces.Add(oSGPiece);
                }
            }
            catch (Exception exc)
            {
                return exc.ToString();
            }

            return "";
        }
        #endregion
        #region properties

        public override Guid LayerID
        {
            get { return this.m_oLayerID; }
            set { this.m_oLayerID = value; }
        }

        /// <summary>
        /// Setting Pieces replaces the list without recomputing TotalGlassArea or
        /// TotalGlassBoxArea.
        /// </summary>
        public override SGPieceList Pieces
        {
            get { return this.m_alPieces; }
            set { this.m_alPieces = value; }
        }

        public override string Name
        {
            get { return this.m_sName; }
            set { this.m_sName = value; }
        }

        public override float TotalGlassArea
        {
            get { return this.m_fTotalGlassArea; }
            set { this.m_fTotalGlassArea = value; }
        }

        public override float TotalGlassBoxArea
        {
            get { return this.m_fTotalGlassBoxArea; }
            set { this.m_fTotalGlassBoxArea = value; }
        }

        public override float BoxArea
        {
            get { return this.m_fBoxArea; }
            set { this.m_fBoxArea = value; }
        }

        public override float BoxPerimeter
        {
            get { return this.m_fBoxPerimeter; }
            set { this.m_fBoxPerimeter = value; }
        }

        /// <summary>
        /// Setting PC does not recompute BoxArea or BoxPerimeter.
        /// </summary>
        public override PrimeContainer PC
        {
            get { return this.m_oPC; }
            set { this.m_oPC = value; }
        }

        #endregion
    }
}
