/*
 * Declares the abstract caming part and a typed list for it. ACaming lists what a subclass must
 * provide: cloning, width change, solder-point counting, serialization, and settings such as
 * material, widths, total length and truncation. It can also point at another ACaming through
 * OuterCaming. ACamingList adds only a casting indexer on top of its base list.
 */
using System;
using System.Xml;
using System.Collections;
using System.Drawing;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    public abstract class ACaming : ASGPart
    {
        public abstract Object GetClone();
        public abstract LayerContainer SetWidth( float width );
        public abstract void MakeOuterCamingGrowInside( bool RemoveOutside );
        public abstract int CountSolderPoints();
        public abstract String GetSerialization();
        public abstract String LoadSerialization( XmlNode node, ArrayList alPrimeContainers );

        abstract public AStainedGlass SG { get; set; }
        abstract public RenderControl RD { set; }
        abstract public ArrayList Primes { get; set; }
        abstract public Color LineColor { get; set; }
        abstract public int FriendlyID { get; set; }
        abstract public bool NeedNoChannel { get; set; }
        abstract public String Material { get; set; }
        abstract public float Width { get; set; }
        abstract public String WidthInch { get; set; }
        abstract public String HeartlineInch { get; set; }
        abstract public float TotalLength { get; set; }
        abstract public PrimeContainer PC { get; }
        abstract public Truncation Truncation { get; set; }
        abstract public ACaming OuterCaming { get; set; }
        abstract public PrimeContainer OriginalCabinetPrimes { get; set; }	
    }

	public class ACamingList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
	{
		public ACamingList() {}
		public ACamingList(int capacity) : base(capacity) {}
		public ACamingList(System.Collections.ICollection collection) : base(collection) {}

		/// <summary>
		/// Casts on read, so a stored object that is not an ACaming makes get throw
		/// InvalidCastException, while a null entry comes back as null. The setter stores the value
		/// without any check.
		/// </summary>
		public ACaming this[int indexin]
		{
			get { return (ACaming)base[indexin]; }
			set { base[indexin] = value; }
		}
	}
}
