/*
 * Rebuilds a MetalMaterial from an XML node, but only when the given identifier equals
 * MetalMaterial.SID; any other identifier returns null.
 */
using System;
using System.Xml;

namespace WeltaRia
{
#pragma warning disable 1591
#pragma warning disable 3009 // for CLSCompliant
	public class MetalMaterialSerializationBootstrapper : AMetalMaterialSerializationBootstrapper
	{
		#region Constructors and Initializers

		public MetalMaterialSerializationBootstrapper()
			: base()
		{
		}
		#endregion //Constructors


		public override AMetalMaterial GetFromSerialization(XmlNode RootNode, string SID)
		{
			if (SID == MetalMaterial.SID)
			{
				MetalMaterial item = new MetalMaterial();
				// The empty instance is created first, then filled from RootNode.
				item.LoadSerialization(RootNode);
				return item;
			}
			return null;
		}

	}
#pragma warning restore 1591
}
#pragma warning restore 3009
