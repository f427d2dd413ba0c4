/*
 * Models one VPort table record of a DXF file as a set of DXFObject slots, one per group code the
 * record can carry. The constructor creates every slot up front, each tagged with its numeric
 * group code, so all slots exist before any data arrives. A reader then hands group-code/value
 * pairs one at a time to FillTable. FillTable matches the code in a switch and stores the value in
 * the matching slot, or appends it to the subclass-marker list for code 100. The properties return
 * those same field objects, so reading a property after filling gives the filled values.
 */
using System;
using System.Collections;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
	/// <summary>
	/// Summary description for ViewPort.
	/// </summary>
	public class ViewPort : ITable
	{
		/// <summary>
		/// Set to ETableCollections.VPort in the constructor and exposed read-only through Type;
		/// nothing else in the class writes it.
		/// </summary>
		private ETableCollections			m_eType ;
		/// <summary>
		/// Each DXFObject field below is a slot for a single group code. FillTable overwrites its
		/// Value, so when a code repeats within a record only the last value is kept.
		/// </summary>
		private DXFObject						m_oName;
		private DXFObject						m_oStandardFlag;
		private DXFObject						m_oEntityHandle;
		private DXFObject						m_oSoftPointerHandle;
		/// <summary>
		/// Points 0 to 5 have X and Y slots only (codes 10–15 and 20–25). No slot exists for codes
		/// 30–35, so FillTable returns false for them. Points 6 and 7 also carry Z through codes 36
		/// and 37.
		/// </summary>
		private DXFObject						m_oX0;
		private DXFObject						m_oY0;
		private DXFObject						m_oX1;
		private DXFObject						m_oY1;
		private DXFObject						m_oX2;
		private DXFObject						m_oY2;
		private DXFObject						m_oX3;
		private DXFObject						m_oY3;
		private DXFObject						m_oX4;
		private DXFObject						m_oY4;
		private DXFObject						m_oX5;
		private DXFObject						m_oY5;
		private DXFObject						m_oX6;
		private DXFObject						m_oY6;
		private DXFObject						m_oZ6;
		private DXFObject						m_oX7;
		private DXFObject						m_oY7;
		private DXFObject						m_oZ7;
		private DXFObject						m_oViewHeight;
		private DXFObject						m_oViewportAspect;
		private DXFObject						m_oLensLength;
		private DXFObject						m_oFrontClipping;
		private DXFObject						m_oBackClipping;
		private DXFObject						m_oSnapRotation;
		private DXFObject						m_oViewTwistAngle;
		private DXFObject						m_oAppStatus;
		private DXFObject						m_oAppID;
		private DXFObject						m_oViewMode;
		private DXFObject						m_oCircleZoom;
		private DXFObject						m_oFastZoom;
		private DXFObject						m_oUCSICON;
		private DXFObject						m_oSnapOnOff;
		private DXFObject						m_oGridOnOff;
		private DXFObject						m_oSnapStyle;
		private DXFObject						m_oSnapIsopair;
		private DXFObject						m_oRenderMode;
		private DXFObject						m_oUCSVP;
		/// <summary>
		/// These are three UCS points. The tens digit of the code picks the axis (1 for X, 2 for Y,
		/// 3 for Z) and the units digit picks the point; for example, 121 is the Y of UCS point 1.
		/// </summary>
		private DXFObject						m_oX0_UCS;
		private DXFObject						m_oY0_UCS;
		private DXFObject						m_oZ0_UCS;
		private DXFObject						m_oX1_UCS;
		private DXFObject						m_oY1_UCS;
		private DXFObject						m_oZ1_UCS;
		private DXFObject						m_oX2_UCS;
		private DXFObject						m_oY2_UCS;
		private DXFObject						m_oZ2_UCS;
		private DXFObject						m_oOrthographics;
		private DXFObject						m_oUCSElevation;
		private DXFObject						m_oUCSHandle;
		private DXFObject						m_oUCSBaseHandle;
		/// <summary>
		/// Collects a new DXFObject for each code-100 pair, in arrival order. A record with several
		/// subclass markers keeps them all, rather than overwriting as the single-value slots do.
		/// </summary>
		private ArrayList						m_alSubclassMarkers;

		/// <summary>
		/// The first DXFObject argument on each line is the group code that FillTable's matching
		/// case label uses. Changing one without the other leaves a slot tagged with a code it
		/// never receives.
		/// </summary>
		public ViewPort()
		{
			m_eType						=ETableCollections.VPort ;
			m_alSubclassMarkers			=new ArrayList();
			// Common table fields take their names from EDXFGroupCodes, point coordinates from
			// EGraphicObjGroupCodes, and the rest from EViewPortGroupCodes. Only the names come
			// from these enums; the numeric codes are written as literals.
			m_oName						=new DXFObject(2,false,"","",EDXFGroupCodes.Name.ToString()) ;
			m_oStandardFlag				=new DXFObject(70,false,"","",EDXFGroupCodes.StandardFlag.ToString()) ;
			m_oEntityHandle				=new DXFObject(5,false,"","",EDXFGroupCodes.EntityHandle.ToString()) ;
			m_oSoftPointerHandle		= new DXFObject(330,false,"","",EDXFGroupCodes.SoftPointer.ToString()) ;
			m_oX0						=new DXFObject(10,false,"","",EGraphicObjGroupCodes.X0.ToString());
			m_oY0						=new DXFObject(20,false,"","",EGraphicObjGroupCodes.Y0.ToString());
			m_oX1						=new DXFObject(11,false,"","",EGraphicObjGroupCodes.X1.ToString());
			m_oY1						=new DXFObject(21,false,"","",EGraphicObjGroupCodes.Y1.ToString());
			m_oX2						=new DXFObject(12,false,"","",EGraphicObjGroupCodes.X2.ToString());
			m_oY2						=new DXFObject(22,false,"","",EGraphicObjGroupCodes.Y2.ToString());
			m_oX3						=new DXFObject(13,false,"","",EGraphicObjGroupCodes.X3.ToString());
			m_oY3						=new DXFObject(23,false,"","",EGraphicObjGroupCodes.Y3.ToString());
			m_oX4						=new DXFObject(14,false,"","",EGraphicObjGroupCodes.X4.ToString());
			m_oY4						=new DXFObject(24,false,"","",EGraphicObjGroupCodes.Y4.ToString());
			m_oX5						=new DXFObject(15,false,"","",EGraphicObjGroupCodes.X5.ToString());
			m_oY5						=new DXFObject(25,false,"","",EGraphicObjGroupCodes.Y5.ToString());
			m_oX6						=new DXFObject(16,false,"","",EGraphicObjGroupCodes.X6.ToString());
			m_oY6						=new DXFObject(26,false,"","",EGraphicObjGroupCodes.Y6.ToString());
			m_oZ6						=new DXFObject(36,false,"","",EGraphicObjGroupCodes.Z6.ToString());
			m_oX7						=new DXFObject(17,false,"","",EGraphicObjGroupCodes.X7.ToString());
			m_oY7						=new DXFObject(27,false,"","",EGraphicObjGroupCodes.Y7.ToString());
			m_oZ7						=new DXFObject(37,false,"","",EGraphicObjGroupCodes.Z7.ToString());
			// Here codes 40–44, 50 and 51 mean view height, aspect, lens length, clipping and
			// angles. They are not the height, radius, measurement or rotation that
			// EGraphicObjGroupCodes assigns to the same numbers for entities, so the meaning
			// depends on which record is being filled.
			m_oViewHeight				=new DXFObject(40,false,"","",EViewPortGroupCodes.ViewHeight.ToString()) ;
			m_oViewportAspect			=new DXFObject(41,false,"","",EViewPortGroupCodes.ViewportAspect.ToString()) ;
			m_oLensLength				=new DXFObject(42,false,"","",EViewPortGroupCodes.LensLength.ToString()) ;
			m_oFrontClipping			=new DXFObject(43,false,"","",EViewPortGroupCodes.FrontClipping.ToString()) ;
			m_oBackClipping				=new DXFObject(44,false,"","",EViewPortGroupCodes.BackClipping.ToString()) ;
			m_oSnapRotation				=new DXFObject(50,false,"","",EViewPortGroupCodes.SnapRotationAngle.ToString()) ;
			m_oViewTwistAngle			=new DXFObject(51,false,"","",EViewPortGroupCodes.ViewTwistAngle.ToString()) ;
			m_oAppStatus				=new DXFObject(68,false,"","",EViewPortGroupCodes.AppStatus.ToString()) ;
			m_oAppID					=new DXFObject(69,false,"","",EViewPortGroupCodes.AppID.ToString()) ;
			m_oViewMode					=new DXFObject(71,false,"","",EViewPortGroupCodes.ViewMode.ToString()) ;
			m_oCircleZoom				=new DXFObject(72,false,"","",EViewPortGroupCodes.CircleZoom.ToString()) ;
			m_oFastZoom					=new DXFObject(73,false,"","",EViewPortGroupCodes.FastZoom.ToString()) ;
			m_oUCSICON					=new DXFObject(74,false,"","",EViewPortGroupCodes.UCSICON.ToString()) ;
			m_oSnapOnOff				=new DXFObject(75,false,"","",EViewPortGroupCodes.SnapOnOff.ToString()) ;
			m_oGridOnOff				=new DXFObject(76,false,"","",EViewPortGroupCodes.GridOnOff.ToString()) ;
			m_oSnapStyle				=new DXFObject(77,false,"","",EViewPortGroupCodes.SnapStyle.ToString()) ;
			m_oSnapIsopair				=new DXFObject(78,false,"","",EViewPortGroupCodes.SnapIsopair.ToString()) ;
			m_oRenderMode				=new DXFObject(281,false,"","",EViewPortGroupCodes.RenderMode.ToString()) ;
			m_oUCSVP					=new DXFObject(65,false,"","",EViewPortGroupCodes.UCSVPValue.ToString()) ;
			m_oX0_UCS					=new DXFObject(110,false,"","",EViewPortGroupCodes.X0_UCS.ToString()) ;
			m_oY0_UCS					=new DXFObject(120,false,"","",EViewPortGroupCodes.Y0_UCS.ToString()) ;
			m_oZ0_UCS					=new DXFObject(130,false,"","",EViewPortGroupCodes.Z0_UCS.ToString()) ;
			m_oX1_UCS					=new DXFObject(111,false,"","",EViewPortGroupCodes.X1_UCS.ToString()) ;
			m_oY1_UCS					=new DXFObject(121,false,"","",EViewPortGroupCodes.Y1_UCS.ToString()) ;
			m_oZ1_UCS					=new DXFObject(131,false,"","",EViewPortGroupCodes.Z1_UCS.ToString()) ;
			m_oX2_UCS					=new DXFObject(112,false,"","",EViewPortGroupCodes.X2_UCS.ToString()) ;
			m_oY2_UCS					=new DXFObject(122,false,"","",EViewPortGroupCodes.Y2_UCS.ToString()) ;
			m_oZ2_UCS					=new DXFObject(132,false,"","",EViewPortGroupCodes.Z2_UCS.ToString()) ;
			m_oOrthographics			=new DXFObject(79,false,"","",EViewPortGroupCodes.OrthographicType.ToString()) ;
			m_oUCSElevation				=new DXFObject(146,false,"","",EViewPortGroupCodes.UCSElevation.ToString()) ;
			// Codes 345 and 346 are stored as received, like the handles in codes 5 and 330.
			// FillTable does not look up or check what they refer to.
			m_oUCSHandle				=new DXFObject(345,false,"","",EViewPortGroupCodes.UCSHandle.ToString()) ;
			m_oUCSBaseHandle			=new DXFObject(346,false,"","",EViewPortGroupCodes.UCSBaseHandle.ToString()) ;
		}

		public ETableCollections Type
		{
			get{return m_eType;}
		}

		/// <summary>
		/// Setters replace the slot object itself, and FillTable then writes into the replacement.
		/// Assigning null makes FillTable throw a NullReferenceException when that slot's code
		/// arrives.
		/// </summary>
		public DXFObject Name
		{
			get{return m_oName ; }
			set{m_oName=value ; }
		}

		public DXFObject StandardFlag
		{
			get{return m_oStandardFlag ; }
			set{m_oStandardFlag=value ; }
		}

		public DXFObject EntityHandle
		{
			get{return m_oEntityHandle ; }
			set{m_oEntityHandle=value ; }
		}

		public DXFObject SoftPointerHandle
		{
			get{return m_oSoftPointerHandle ; }
			set{m_oSoftPointerHandle=value ; }
		}


		public DXFObject X0
		{
			get{return m_oX0;}
			set{m_oX0=value;}
		}

		public DXFObject Y0
		{
			get{return m_oY0;}
			set{m_oY0=value;}
		}
 
		public DXFObject X1
		{
			get{return m_oX1;}
			set{m_oX1=value;}
		}

		public DXFObject Y1
		{
			get{return m_oY1;}
			set{m_oY1=value;}
		}

		public DXFObject X2
		{
			get{return m_oX2;}
			set{m_oX2=value;}
		}

		public DXFObject Y2
		{
			get{return m_oY2;}
			set{m_oY2=value;}
		}

		public DXFObject X3
		{
			get{return m_oX3;}
			set{m_oX3=value;}
		}

		public DXFObject Y3
		{
			get{return m_oY3;}
			set{m_oY3=value;}
		}

		public DXFObject X4
		{
			get{return m_oX4;}
			set{m_oX4=value;}
		}

		public DXFObject Y4
		{
			get{return m_oY4;}
			set{m_oY4=value;}
		}

		public DXFObject X5
		{
			get{return m_oX5;}
			set{m_oX5=value;}
		}

		public DXFObject Y5
		{
			get{return m_oY5;}
			set{m_oY5=value;}
		}

		public DXFObject X6
		{
			get{return m_oX6;}
			set{m_oX6=value;}
		}

		public DXFObject Y6
		{
			get{return m_oY6;}
			set{m_oY6=value;}
		}

		public DXFObject Z6
		{
			get{return m_oZ6;}
			set{m_oZ6=value;}
		}
 
		public DXFObject X7
		{
			get{return m_oX7;}
			set{m_oX7=value;}
		}

		public DXFObject Y7
		{
			get{return m_oY7;}
			set{m_oY7=value;}
		}

		public DXFObject Z7
		{
			get{return m_oZ7;}
			set{m_oZ7=value;}
		}

		public DXFObject ViewHeight
		{
			get{return m_oViewHeight;}
			set{m_oViewHeight=value;}
		}

		public DXFObject ViewportAspect
		{
			get{return m_oViewportAspect;}
			set{m_oViewportAspect=value;}
		}

		public DXFObject LensLength
		{
			get{return m_oLensLength;}
			set{m_oLensLength=value;}
		}

		public DXFObject FrontClipping
		{
			get{return m_oFrontClipping;}
			set{m_oFrontClipping=value;}
		}

		public DXFObject BackClipping
		{
			get{return m_oBackClipping;}
			set{m_oBackClipping=value;}
		}

		public DXFObject SnapRotation
		{
			get{return m_oSnapRotation;}
			set{m_oSnapRotation=value;}
		}

		public DXFObject ViewTwistAngle
		{
			get{return m_oViewTwistAngle;}
			set{m_oViewTwistAngle=value;}
		}

		public DXFObject AppStatus
		{
			get{return m_oAppStatus;}
			set{m_oAppStatus=value;}
		}

		public DXFObject AppID
		{
			get{return m_oAppID;}
			set{m_oAppID=value;}
		}

		public DXFObject ViewMode
		{
			get{return m_oViewMode;}
			set{m_oViewMode=value;}
		}

		public DXFObject CircleZoom
		{
			get{return m_oCircleZoom;}
			set{m_oCircleZoom=value;}
		}

		public DXFObject FastZoom
		{
			get{return m_oFastZoom;}
			set{m_oFastZoom=value;}
		}

		public DXFObject UCSICON
		{
			get{return m_oUCSICON;}
			set{m_oUCSICON=value;}
		}

		public DXFObject SnapOnOff
		{
			get{return m_oSnapOnOff;}
			set{m_oSnapOnOff=value;}
		}

		public DXFObject GridOnOff
		{
			get{return m_oGridOnOff;}
			set{m_oGridOnOff=value;}
		}

		public DXFObject SnapStyle
		{
			get{return m_oSnapStyle;}
			set{m_oSnapStyle=value;}
		}

		public DXFObject SnapIsopair
		{
			get{return m_oSnapIsopair;}
			set{m_oSnapIsopair=value;}
		}

		public DXFObject RenderMode
		{
			get	{return m_oRenderMode;}
			set	{m_oRenderMode=value;}
		}

		public DXFObject UCSVP
		{
			get	{return m_oUCSVP;}
			set	{m_oUCSVP=value;}
		}

		public DXFObject X0_UCS
		{
			get	{return m_oX0_UCS;}
			set	{m_oX0_UCS=value;}
		}

		public DXFObject Y0_UCS
		{
			get	{return m_oY0_UCS;}
			set	{m_oY0_UCS=value;}
		}

		public DXFObject Z0_UCS
		{
			get	{return m_oZ0_UCS;}
			set	{m_oZ0_UCS=value;}
		}

		public DXFObject X1_UCS
		{
			get	{return m_oX1_UCS;}
			set	{m_oX1_UCS=value;}
		}

		public DXFObject Y1_UCS
		{
			get	{return m_oY1_UCS;}
			set	{m_oY1_UCS=value;}
		}
 
		public DXFObject Z1_UCS
		{
			get	{return m_oZ1_UCS;}
			set	{m_oZ1_UCS=value;}
		}

		public DXFObject X2_UCS
		{
			get	{return m_oX2_UCS;}
			set	{m_oX2_UCS=value;}
		}

		public DXFObject Y2_UCS
		{
			get	{return m_oY2_UCS;}
			set	{m_oY2_UCS=value;}
		}

		public DXFObject Z2_UCS
		{
			get	{return m_oZ2_UCS;}
			set	{m_oZ2_UCS=value;}
		}

		public DXFObject OrthographicType
		{
			get	{return m_oOrthographics;}
			set	{m_oOrthographics=value;}
		}

		public DXFObject UCSElevation
		{
			get	{return m_oUCSElevation;}
			set	{m_oUCSElevation=value;}
		}

		public DXFObject UCSHandle
		{
			get	{return m_oUCSHandle;}
			set	{m_oUCSHandle=value;}
		}

		public DXFObject UCSBaseHandle
		{
			get	{return m_oUCSBaseHandle;}
			set	{m_oUCSBaseHandle=value;}
		}

		/// <summary>
		/// Replacing the list also changes where code-100 pairs go. A null list makes FillTable
		/// throw on code 100.
		/// </summary>
		public ArrayList SubclassMarkers
		{
			get{return m_alSubclassMarkers;}
			set{m_alSubclassMarkers=value;}
		}

		/// <summary>
		/// Routes one group-code/value pair into this record. It returns true when the code has a
		/// case here; otherwise it returns false and leaves every slot unchanged. Pairs can arrive
		/// in any order because each case is independent. For example, the pair (40, 12.5) sets
		/// ViewHeight's Value and returns true, while (30, 1.0) returns false.
		/// </summary>
		public bool FillTable(GroupCodeValuePair pair)
		{
			// Stays false unless a case matches, so codes without a case, including 0 and the Z
			// codes 30–35, report false.
			bool blnRetVal			=false ;

			switch(pair.GroupCode )
			{
				// The first four cases cover the codes shared with other table records: name 2,
				// flag 70, handle 5 and soft pointer 330. The order of the cases has no effect,
				// since the switch matches by value.
				case 2: 
					blnRetVal=true;
					m_oName.Value=pair.Value;
					break;
				case 70:
					blnRetVal=true;
					m_oStandardFlag.Value=pair.Value;
					break;
				case 5:
					blnRetVal=true;
					m_oEntityHandle.Value=pair.Value;
					break;
				case 330:
					blnRetVal					=true ;
					m_oSoftPointerHandle.Value	=pair.Value ;
					break;
				// Unlike every other case, code 100 does not overwrite. It builds a fresh
				// DXFObject for each pair and appends it, so two markers produce two list entries.
				case 100:
					blnRetVal=true;
					DXFObject obj=new DXFObject(100,false,"","",EDXFGroupCodes.SubclassMarker.ToString());
					obj.Value=pair.Value;
					m_alSubclassMarkers.Add(obj);
					break;
				// Cases match the exact integer, so each point relies on code 10+n being its X and
				// 20+n its Y.
				case 10:
					blnRetVal=true;
					m_oX0.Value=pair.Value;
					break;
				case 20:
					blnRetVal=true;
					m_oY0.Value=pair.Value;
					break;
				case 11:
					blnRetVal=true;
					m_oX1.Value=pair.Value;
					break;
				case 21:
					blnRetVal=true;
					m_oY1.Value=pair.Value;
					break;
				case 12:
					blnRetVal=true;
					m_oX2.Value=pair.Value;
					break;
				case 22:
					blnRetVal = true;
					m_oY2.Value=pair.Value;
					break;
				case 13:
					blnRetVal = true;
					m_oX3.Value = pair.Value;
					break;
				case 23:
					blnRetVal =true;
					m_oY3.Value = pair.Value;
					break;
				case 14:
					blnRetVal=true;
					m_oX4.Value=pair.Value;
					break;
				case 24:
					blnRetVal=true;
					m_oY4.Value=pair.Value;
					break;
				case 15:
					blnRetVal=true;
					m_oX5.Value=pair.Value;
					break;
				case 25:
					blnRetVal=true;
					m_oY5.Value=pair.Value;
					break;
				case 16:
					blnRetVal=true;
					m_oX6.Value=pair.Value;
					break;
				case 26:
					blnRetVal=true;
					m_oY6.Value=pair.Value;
					break;
				// Only points 6 and 7 take a Z value; 36 and 37 are the only codes in the 30–39
				// range handled here.
				case 36:
					blnRetVal=true;
					m_oZ6.Value=pair.Value;
					break;
				case 17:
					blnRetVal=true;
					m_oX7.Value=pair.Value;
					break;
				case 27:
					blnRetVal=true;
					m_oY7.Value=pair.Value;
					break;
				case 37:
					blnRetVal=true;
					m_oZ7.Value=pair.Value;
					break;
				// View height through back clipping arrive on consecutive codes 40–44. Each pair
				// replaces the slot's value, so a record with two code-40 pairs keeps the second.
				case 40:
					blnRetVal=true;
					m_oViewHeight.Value=pair.Value;
					break;
				case 41:
					blnRetVal=true;
					m_oViewportAspect.Value=pair.Value;
					break;
				case 42:
					blnRetVal=true;
					m_oLensLength.Value=pair.Value;
					break;
				case 43:
					blnRetVal=true;
					m_oFrontClipping.Value=pair.Value;
					break;
				case 44:
					blnRetVal=true;
					m_oBackClipping.Value=pair.Value;
					break;
				case 50:
					blnRetVal=true;
					m_oSnapRotation.Value=pair.Value;
					break;
				case 51:
					blnRetVal=true;
					m_oViewTwistAngle.Value=pair.Value;
					break;
				case 68:
					blnRetVal=true;
					m_oAppStatus.Value=pair.Value;
					break;
				case 69:
					blnRetVal=true;
					m_oAppID.Value=pair.Value;
					break;
				case 71:
					blnRetVal=true;
					m_oViewMode.Value=pair.Value;
					break;
				case 72:
					blnRetVal=true;
					m_oCircleZoom.Value=pair.Value; ;
					break;
				case 73:
					blnRetVal=true;
					m_oFastZoom.Value=pair.Value;;
					break;
				case 74:
					blnRetVal=true;
					m_oUCSICON.Value=pair.Value;
					break;
				case 75:
					blnRetVal=true;
					m_oSnapOnOff.Value=pair.Value;;
					break;
				case 76:
					blnRetVal=true;
					m_oGridOnOff.Value=pair.Value;
					break;
				case 77:
					blnRetVal=true;
					m_oSnapStyle.Value=pair.Value; ;
					break;
				case 78:
					blnRetVal=true;
					m_oSnapIsopair.Value=pair.Value;;
					break;
				case 281:
					blnRetVal=true;
					m_oRenderMode.Value=pair.Value;
					break;
				case 65:
					blnRetVal=true;
					m_oUCSVP.Value=pair.Value;
					break;
				case 110:
					blnRetVal=true;
					m_oX0_UCS.Value=pair.Value;
					break;
				case 120:
					blnRetVal=true;
					m_oY0_UCS.Value=pair.Value;
					break;
				case 130:
					blnRetVal=true;
					m_oZ0_UCS.Value=pair.Value;
					break;
				case 111:
					blnRetVal=true;
					m_oX1_UCS.Value=pair.Value;
					break;
				case 121:
					blnRetVal=true;
					m_oY1_UCS.Value=pair.Value;
					break;
				case 131:
					blnRetVal=true;
					m_oZ1_UCS.Value=pair.Value;
					break;
				case 112:
					blnRetVal=true;
					m_oX2_UCS.Value=pair.Value;
					break;
				case 122:
					blnRetVal=true;
					m_oY2_UCS.Value=pair.Value;
					break;
				case 132:
					blnRetVal=true;
					m_oZ2_UCS.Value=pair.Value;	;
					break;
				case 79:
					blnRetVal=true;
					m_oOrthographics.Value=pair.Value;
					break;
				case 146:
					blnRetVal=true;
					m_oUCSElevation.Value=pair.Value;
					break;
				case 345:
					blnRetVal=true;
					m_oUCSHandle.Value=pair.Value;
					break;
				case 346:
					blnRetVal=true;
					m_oUCSBaseHandle.Value=pair.Value;
					break;
			}
			// A false result tells the caller the pair was not stored anywhere in this record.
			return blnRetVal ;
		}
	}
}
