using System;
using System.Xml;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia 
{
    /// <summary>
    /// Main class for the groove data.
    /// This class derives from AGroove.
    /// </summary>
    public class Groove: AGroove
    {
        #region [Instance Creation & Cleanup Methods]
        /// <summary>Serialization identifier.</summary>
		public const string SID = "Groove";
        /// <summary>Constructor method.</summary>
		public Groove()
		{ 
        }
        #endregion
        #region [Methods that implement abstract methods defined in AGroove]
		/// <summary>Method that creates a new instance of this AGroove derived class.</summary>
        /// <returns>New instance of this type.</returns>
        protected override AGroove GetNewInstance() { return new Groove(); }
		/// <summary>Abstract method used to retrieve the unique serialization identifier for this specific derived class.</summary>
        /// <returns>The unique serialization identifier for this specific derived class.</returns>
        protected override string GetSerializationIdentifier() { return SID; }
		/// <summary>Method that returns the SerializationBootstrapper used to deserialize the metal material of the Groove class.</summary>
        /// <returns>the SerializationBootstrapper instantiated to deserialize the metal material of the Groove class.</returns>
        protected override AMetalMaterialSerializationBootstrapper GetMetalMaterialSerializationBootstrapper() { return new MetalMaterialSerializationBootstrapper(); }
		/// <summary>Method that returns a metal material.</summary>
        /// <returns>the material to be used for the groove.</returns>
        protected override AMetalMaterial GetMetalMaterialForIdentifierString() { return new MetalMaterial(); }
		#endregion
    }

	#region [GrooveSerializationBootstrapper]
	/// <summary>
	/// Class that bootstraps the Groove classes' serialized objects so they can be
	/// restored. This class is used to initiate the deserialization of content from the
	/// supplied XmlNode and the object identifier given.
	/// </summary>
	public class GrooveSerializationBootstrapper : AGrooveSerializationBootstrapper
	{
		#region [Constructor]
		/// <summary>Constructor method.</summary>
		public GrooveSerializationBootstrapper() {}
		#endregion
		#region [Method that Deserializes content from the XmlNode]
		/// <summary>Deserializes a Groove from the supplied root XmlNode.</summary>
		/// <param name="RootNode">The root node from serialization.</param>
        /// <param name="SID">The serialization identifier.</param>
		/// <returns>the deserialized class.</returns>
		public override AGroove GetFromSerialization(XmlNode RootNode, string SID) 
		{ 
			// If the serialization identifier is for this class...
			if (SID == Groove.SID)
			{
				// Create a new class member to hold serialized data.
				Groove _groove = new Groove();
	
				// Deserialize the data.
				_groove.LoadSerialization(RootNode);
				
				// If the prime container was not found, look it up in the PrimeContainers.
				if (_groove.PC == null && base.PrimeContainers != null)
				{
					// Only runs when LoadSerialization left PC unset, so a container restored from
					// the node always takes precedence over this lookup.
					foreach ( PrimeContainer _currentPC in base.PrimeContainers )
					{
						// Matching is by ID alone; if no container matches, PC stays null and the
						// groove is still returned without a 3D shape link.
						if (_currentPC.ID.Equals(_groove.GetPrimeContainerID()))
						{
							//set the PC to this prime container, then break
							_groove.PC = _currentPC;
							// The first container with a matching ID wins, so duplicate IDs later
							// in the list are ignored.
							break;
						}
					}
				}
				// Return the results.
				return _groove;
			}

			// If this code is reached, the SID does not match this class. Return null.
			return null;
		}
		#endregion
	}

	#endregion
}
