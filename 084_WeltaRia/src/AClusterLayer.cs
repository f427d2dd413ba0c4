using System;
using System.Collections;
using System.Drawing;
using System.Xml;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for ClusterLayer.
	/// </summary>
	public abstract class AClusterLayer : System.MarshalByRefObject,
		IDisposable, 
		ICloneable	
	{

        /// <summary>
        /// The Guid identifies the layer, so a clone that keeps the same LayerID cannot be told
        /// apart from its source by ID.
        /// </summary>
        abstract public Guid LayerID { get; set; }
        abstract public ClusterPieceList Pieces { get; set; }
        abstract public string Name { get; set; }
        abstract public Color LayerColor { get; set; }

        abstract public string GetSerialization();
        /// <summary>
        /// Prime containers loaded earlier are passed in so the layer's pieces can refer to them.
        /// </summary>
        abstract public string LoadSerialization( System.Xml.XmlNode clusterlayernode, System.Collections.ArrayList alPrimeContainers );

        // Clone will be overwritten, but we can't have a pure virtual function (abstract)
        //  and still make calls to it from WERCS_LIB since it can't handle assembly differences.
        public AClusterLayer()
		{
		}

        // Since we can't define an abstract function here, we'll just return
        //  null in the base class, we'll overwrite it in the child.
        public virtual object Clone()
        {
            // The base class always returns null, so a derived layer that does not supply its own
            // Clone yields null to every caller.
            return null;
        }

        /// <summary>
        /// Need to implement the Dispose member since this class implements IDisposable.
        /// </summary>
        public void Dispose()
        {
        }
	}
}
