/*
 * Carries a list of UserGroup objects and converts it to and from XML: a root element, a
 * UserGroups wrapper, and one UserGroup element per group. Each group writes itself through
 * UserGroup.WriteSerialization on the shared writer. On load, each child of the wrapper becomes a
 * new UserGroup filled by its own node loader. A null or empty list writes no wrapper, so it
 * reloads as null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {

	/// <summary>
	/// GetUserGroupsOutput  transfer object.
	/// </summary>
	public class GetUserGroupsOutput {
		#region Class Constants
		public const string SerializationName = "GetUserGroupsOutput";
		#endregion
		
		#region Constructor
		/// <summary>
		/// Constructor.  
		/// </summary>
		public GetUserGroupsOutput() {}
	  /// <summary>
	  /// Stores the given list reference itself; later changes to that list show up in this object.
	  /// </summary>
	  public GetUserGroupsOutput(List<UserGroup> userGroups) {
	    this.UserGroups = userGroups;
	  }

    /// <summary>
    /// Constructor.  
    /// </summary>
    public GetUserGroupsOutput(string serialization) {
      LoadSerialization(serialization);
    }
    #endregion
    
		#region Properties
    public List<UserGroup> UserGroups { get; set; } 
    #endregion

		#region Serialization
		public string GetSerialization(){
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			using(XmlWriter writer = XmlWriter.Create(sb, settings)){
				writer.WriteStartElement(SerializationName);
        // The wrapper is skipped for a null or empty list, but the root element is always written.
        if (this.UserGroups != null && this.UserGroups.Count > 0) {
          writer.WriteStartElement("UserGroups");
            foreach (UserGroup group in UserGroups)
            {
              group.WriteSerialization(writer);
            }
          writer.WriteEndElement(); // End UserGroups
        }
        writer.WriteEndElement(); // End Serialization

        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }

    public void LoadSerialization(string xml) {
      if(String.IsNullOrEmpty(xml)) {
        return;
      }
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xml);
      this.LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(XmlNode rootNode) {
      foreach (XmlNode node in rootNode.ChildNodes) {
        if(node.NodeType == XmlNodeType.Element) {
          // A UserGroups wrapper with no child nodes is ignored and leaves UserGroups as it was,
          // instead of setting an empty list.
          if (node.Name == "UserGroups" && node.ChildNodes != null && node.ChildNodes.Count > 0) {
            this.UserGroups = new List<UserGroup>();
              foreach(XmlNode groupNodes in node.ChildNodes) {
                // Every child node of the wrapper, whatever its type, becomes a UserGroup and is
                // added. UserGroup.LoadSerialization then reads that child's own elements.
                UserGroup currGroup = new UserGroup();
                currGroup.LoadSerialization(groupNodes);
                this.UserGroups.Add(currGroup);
              }
          }
        }
      }
    }

    #endregion
  }
}
