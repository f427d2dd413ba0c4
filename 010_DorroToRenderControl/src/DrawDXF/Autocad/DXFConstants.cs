using System;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    /// <summary>
    /// Enumerated constant that identifies the type of DXF entity
    /// </summary>
    public enum EEntityTypes 
	{
		/// <summary>
		/// Common is zero, so an uninitialised value reads as Common rather than as a real entity
		/// type.
		/// </summary>
		Common=0 ,
		Line=1 ,
		Arc=2,
		Text=3,
		MText=4,
		LWPolyLine=5,
		Circle=6,
		Dimension=7,
		Hatch=8,
		Solid=9
	}
	/// <summary>
    /// Enumerated constant that identifies a AutoCAD graphic object
    /// </summary>
	public enum EGraphicObjGroupCodes
	{
		/// <summary>
		/// The n-th point uses 10+n, 20+n and 30+n, e.g. X8=18 and Y8=28. Z stops at 37 because 38
		/// and 39 are elevation and thickness.
		/// </summary>
		Text=1,
		X0=10,
		X1=11,
		X2=12,
		X3=13,
		X4=14,
		X5=15,
		X6=16,
		X7=17,
		X8=18,
		Y0=20,
		Y1=21,
		Y2=22,
		Y3=23,
		Y4=24,
		Y5=25,
		Y6=26,
		Y7=27,
		Y8=28,
		Z0=30,
		Z1=31,
		Z2=32,
		Z3=33,
		Z4=34,
		Z5=35,
		Z6=36,
		Z7=37,
		Elevation=38,
		Thickness=39,
		Height=40,
		Radius=40,
		Measurement=42,
		LineType=48 ,
		Rotation=50,
		EndAngle=51,
		DimensionType=70,
		AttachmentPoint=71,
		DimensionTextStyle=72,
		LineWeight=370
	}

	/// <summary>
	/// Identifies a AutoCAD layer group code.
	/// </summary>
	public enum ELayerGroupCodes
	{
		PlottingFlag=290 ,
		LineWeight=370,
		HardPointerID=390
	}

	/// <summary>
	/// Identifies a AutoCAD dimension style group code.
	/// </summary>
	public enum EDimStyleGroupCodes
	{
		DIMPOST=3 ,
		DIMAPOST=4,
		DIMBLK=5
	}

	/// <summary>
	/// Identifies a AutoCAD lightweight polyline group code.
	/// </summary>
	public enum ELWPolylineGroupCodes
	{
		X=10,
		Y=20,
		Elevation=38,
		Thickness=39,
		StartWidth=40 ,
		EndWidth=41 ,
		Bulge=42 ,
		ConstantWidth=43,
		PolylineFlag=70 ,
		NumberOfVertices=90,
		AcDbPolyline=100
	}

	/// <summary>
	/// Identifies a AutoCAD line group code; the values are those of EGraphicObjGroupCodes.
	/// </summary>
	public enum ELineGroupCodes
	{
		Thickness=39,
		LineType=48,
		LineWeight=370
	}

	/// <summary>
	/// Identifies a AutoCAD dimension group code.
	/// </summary>
	public enum EDimensionGroupCodes
	{
		UserDimensionText=1,
		X0=10,
		X1=11,
		X3=13,
		X4=14,
		Y0=20,
		Y1=21,
		Y3=23,
		Y4=24,
		MeasuredDimensionText=42,
		Angle=50,
		DimensionType=70,
		AttachmentPoint=71
	}

	/// <summary>
	/// Identifies a AutoCAD blockrecord group code.
	/// </summary>
	public enum EBlockrECORDGroupCodes
	{
		DxfBinaryData=310 ,
		Xdata_Data=1000,
		Xdata_AppName=1001,
		Xdata_BeginEnd=1002,
		Version=1070
	}

    /// <summary>
    /// Identifies each of the common DXF section labels
    /// </summary>
	public enum EDXFSections
	{
		None=0 ,
		Header=1,
		Tables=2,
		Blocks=3,
		Entities=4,
		Objects=5,
        /// <summary>
        /// Classes is 6 although the CLASSES section comes before TABLES in a file, so these
        /// numbers do not give section order.
        /// </summary>
        Classes = 6
	}

	/// <summary>
	/// Identifies a DXF group code common to all entity types.
	/// </summary>
	public enum EDXFGroupCodes
	{
		EntityType=0,
		PrimaryText=1,
		Name=2,
		OtherName1=3,
		OtherName2=4,
		EntityHandle=5,
		LineTypeName=6,
		TextSyleName=7,
		LayerName=8,
		DXFVariableName=9,
		/// <summary>
		/// ObjectVisibility and ColorNumber share 62, so Enum.ToString and parsing cannot tell them
		/// apart for that value.
		/// </summary>
		ObjectVisibility=62,
		ColorNumber=62,
		ModelSpace=67,
		StandardFlag=70,
		SubclassMarker=100,
		SoftPointer=330,
		HardPointer=340
	}


	/// <summary>
	/// Identifies common DXF color values.
	/// </summary>
	public enum EDXFColor
	{
		/// <summary>
		/// These numbers are colour values as written under group code 62.
		/// </summary>
		Red=1,
		Yellow=2,
		Green=3,
		Cyan=4,
		Blue=5,
		Magenta=6,
		BlackWhite=7,
		Gray=8
	}
}
