/*
 * Holds four buffer settings with defaults and reads them from the attributes of an XML element.
 * The Obsolete attribute is set as an error, so any code that references the class fails to
 * compile.
 */
using System;

using System.Xml;

namespace WeltaRia
{
	[Obsolete("The SQLiteBufferSettings setting is no longer used. SQLite connections use the default cache size.", true)]
	public class SQLiteBufferSettings
	{
		#region Private Fields

		private bool mEnabled;
		private int mRequiredMemory;
		private int mSize;
		private int mBrandThreshold;

		#endregion

		#region Public Properties

		public bool Enabled
		{
			get { return mEnabled; }
			set { mEnabled = value; }
		}
		public int RequiredMemory
		{
			get { return mRequiredMemory; }
			set { mRequiredMemory = value; }
		}
		public int Size
		{
			get { return mSize; }
			set { mSize = value; }
		}
		public int BrandThreshold
		{
			get { return mBrandThreshold; }
			set { mBrandThreshold = value; }
		}

		#endregion

		#region Constructor

		/// <summary>
		/// These defaults stay in place for every attribute that LoadSerialization does not find.
		/// </summary>
		public SQLiteBufferSettings()
		{
			mEnabled = true;
			mRequiredMemory = 1024;
			mSize = 100;
			mBrandThreshold = 5;
		}

		#endregion

		public void LoadSerialization(XmlNode node)
		{
			// A node that is not an element is ignored, and all settings stay unchanged.
			if (node.NodeType == XmlNodeType.Element)
			{
				XmlAttributeCollection attributes = node.Attributes;
				foreach(XmlAttribute attr in attributes)
				{
					// Names are matched case-sensitively and unknown attributes are skipped. A
					// malformed value makes Parse throw partway, keeping the earlier assignments.
					switch(attr.Name)
					{
						case "Enabled":
							this.mEnabled = bool.Parse(attr.Value);
							break;
						case "RequiredMemory":
							this.mRequiredMemory = int.Parse(attr.Value);
							break;
						case "Size":
							this.mSize = int.Parse(attr.Value);
							break;
						case "BrandThreshold":
							this.mBrandThreshold = int.Parse(attr.Value);
							break;
					}
				}
			}
		}
	}
}
