// The DXF reading model: one group-code/value pair of a file, the list of them,
// one field of a table record or entity, and the fields every entity shares.
using System.Collections;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    /// <summary>
    /// One group code and the value on the line after it; LineNumber is the value's line in the file.
    /// </summary>
    public class GroupCodeValuePair
    {
        public int GroupCode;
        public string Value = "";
        public int LineNumber;
    }

    public class GroupCodeValuePairList : ArrayList
    {
        public new GroupCodeValuePair this[int index]
        {
            get { return (GroupCodeValuePair)base[index]; }
        }
    }

    /// <summary>
    /// One field of a DXF record: its group code, whether the format requires it, its default and its value
    /// (never null), and a readable name.
    /// </summary>
    public class DXFObject
    {
        private string m_sValue;

        public DXFObject(int groupCode, bool required, string defaultValue, string value, string name)
        {
            GroupCode = groupCode;
            Required = required;
            DefaultValue = defaultValue;
            Value = value;
            Name = name;
        }

        public int GroupCode { get; set; }
        public bool Required { get; set; }
        public string DefaultValue { get; set; }
        public string Name { get; set; }

        public string Value
        {
            get { return m_sValue; }
            set { m_sValue = value ?? ""; }
        }
    }

    /// <summary>
    /// The fields every entity carries (handle, layer, line type name, colour); FillEntity takes those codes and
    /// returns false for the rest, which the derived entity then reads.
    /// </summary>
    public abstract class DXFCommonEntity : IEntity
    {
        private DXFObject m_oEntityHandle = new DXFObject((int)EDXFGroupCodes.EntityHandle, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
        private DXFObject m_oLayerName = new DXFObject((int)EDXFGroupCodes.LayerName, true, "0", "", EDXFGroupCodes.LayerName.ToString());
        private DXFObject m_oLineTypeName = new DXFObject((int)EDXFGroupCodes.LineTypeName, false, "", "", EDXFGroupCodes.LineTypeName.ToString());
        private DXFObject m_oColorNumber = new DXFObject((int)EDXFGroupCodes.ColorNumber, false, "", "", EDXFGroupCodes.ColorNumber.ToString());

        public abstract EEntityTypes Type { get; set; }

        public DXFObject EntityHandle { get { return m_oEntityHandle; } set { m_oEntityHandle = value; } }
        public DXFObject LayerName { get { return m_oLayerName; } set { m_oLayerName = value; } }
        public DXFObject LineTypeName { get { return m_oLineTypeName; } set { m_oLineTypeName = value; } }
        public DXFObject ColorNumber { get { return m_oColorNumber; } set { m_oColorNumber = value; } }

        public virtual bool FillEntity(GroupCodeValuePair pair)
        {
            switch ((EDXFGroupCodes)pair.GroupCode)
            {
                case EDXFGroupCodes.EntityHandle:
                    m_oEntityHandle.Value = pair.Value;
                    return true;
                case EDXFGroupCodes.LayerName:
                    m_oLayerName.Value = pair.Value;
                    return true;
                case EDXFGroupCodes.LineTypeName:
                    m_oLineTypeName.Value = pair.Value;
                    return true;
                case EDXFGroupCodes.ColorNumber:
                    m_oColorNumber.Value = pair.Value;
                    return true;
            }
            return false;
        }
    }
}
