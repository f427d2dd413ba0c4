/*
 * Captures each column's header text, width and display order from a VirtualListView, serializes
 * them with BinaryFormatter into a Base64 string, and can later parse such a string and apply it
 * back to a list view. GetListViewSettings builds a ListViewSettings through its constructor,
 * which queries the native control for column order; RestoreListViewSettings deserializes through
 * SettingsBinder and then calls RestoreFormat. Errors in either direction are swallowed, so
 * callers get an empty string or an unchanged view.
 */
using System;
using System.Collections;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace DorroTo.VirtualListView
{
	/// <summary>
	/// Used to Deflate and Inflate the formatting of ListViews
	/// </summary>

	[Serializable()]
	public class ListViewSettings
	{
		/// <summary>
		/// All the headers of the ListView
		/// </summary>
		[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ListViewColumn), ElementName="ListViewColumns")]
		public ArrayList listViewCols = new ArrayList();

		/// <summary>
		/// Creates a new ViewSettings instance from a ListView
		/// </summary>
		public ListViewSettings(VirtualListView listView)
		{
			// Any failure here leaves listViewCols holding only the columns read so far.
			try
			{
				LV_COLUMN lvc;
				foreach(System.Windows.Forms.ColumnHeader col in listView.Columns)
				{
					lvc = new LV_COLUMN();
					lvc.mask = 0x20; // LVCF_ORDER
					WindowsFunction.SendMessage(listView.Handle, 0x105F, col.Index, ref lvc); // LVM_GETCOLUMNW
					// Width and text come from the managed ColumnHeader, but the display order,
					// which can differ from Index, is read from the native control.
					listViewCols.Add(new ListViewColumn(col.Text, col.Width, lvc.iOrder));
				}
			}
			catch{}
		}

		public void RestoreFormat(VirtualListView listView)
		{
			try
			{
				// Hidden while columns change and shown again in finally, even if restoring
				// throws.
				listView.Hide();
				// Columns are matched by header text, not index; a saved column whose header is
				// absent is skipped, and with duplicate headers only the first match gets the
				// settings.
				for (int i=0; i<listViewCols.Count; i++)
				{
					foreach(System.Windows.Forms.ColumnHeader col in listView.Columns)
					{
						if (col.Text == ((ListViewColumn)listViewCols[i]).header)
						{
							LV_COLUMN lvc = new LV_COLUMN();
							lvc.mask = 0x20; // LVCF_ORDER
							lvc.iOrder = ((ListViewColumn)listViewCols[i]).order;
							WindowsFunction.SendMessage(listView.Handle, 0x1060, col.Index, ref lvc); // LVM_SETCOLUMNW
							col.Width = ((ListViewColumn)listViewCols[i]).width;
							break;
						}
					}
				}
			}
			catch{}
			finally
			{
				listView.Show();
			}
		}

		public static string GetListViewSettings(VirtualListView listView)
		{
			string returnString = string.Empty;
			try 
			{
				ListViewSettings viewSettings = new ListViewSettings(listView);
					
				//Save all viewSettings to memory
				System.Runtime.Serialization.IFormatter formatter = new BinaryFormatter();
				Stream stream = new MemoryStream(1024);
				formatter.Serialize(stream, viewSettings);
				stream.Position = 0;

				//Put viewSettings into a byte array
				byte[] b = new byte[stream.Length];
				stream.Read(b, 0, (int)stream.Length); 

				// Convert byte array to string 
				returnString = Convert.ToBase64String(b);
				stream.Close();
			}
			catch{}
			// Empty when anything above threw.
			return returnString;
		}

		public static void RestoreListViewSettings(VirtualListView listView, string settings)
		{
			ListViewSettings viewSettings = null;
			try
			{
				System.Runtime.Serialization.IFormatter formatter = new BinaryFormatter();
				// Only the settings types may be read back from the stream
				formatter.Binder = new SettingsBinder();
				byte[] b = Convert.FromBase64String(settings);
				Stream stream = new MemoryStream(b.Length);
				stream.Write(b, 0, b.Length);
				stream.Position = 0;
		
				viewSettings = (ListViewSettings)formatter.Deserialize(stream);
				stream.Close();

				viewSettings.RestoreFormat(listView); 
			}
			catch{}

		}

		private sealed class SettingsBinder : SerializationBinder
		{
			private static readonly Type[] allowedTypes = new Type[]
			{
				typeof(ListViewSettings),
				typeof(ListViewColumn),
				typeof(ArrayList),
				typeof(object[])
			};

			public override Type BindToType(string assemblyName, string typeName)
			{
				// Matches by full type name only, ignoring assemblyName; any other type stops
				// deserialization with an exception that RestoreListViewSettings swallows.
				foreach (Type type in allowedTypes)
				{
					if (type.FullName == typeName)
						return type;
				}
				throw new SerializationException("Unexpected type in list view settings.");
			}
		}
	}

	[Serializable]
	public class ListViewColumn
	{
		public string header;
		public int width;
		public int order;

		public ListViewColumn(string colHeader, int colWidth, int colOrder)
		{
			header = colHeader;
			width = colWidth;
			order = colOrder;
		}
	}
}
