/*
 * Lists DXF group codes for viewport table entries; codes it shares with the view table carry the
 * same numbers, so both can be read alike.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum EViewPortGroupCodes {
        ViewHeight = 40,
        ViewportAspect = 41,
        LensLength = 42,
        FrontClipping = 43,
        BackClipping = 44,
        SnapRotationAngle = 50,
        ViewTwistAngle = 51,
        UCSVPValue = 65,
        AppStatus = 68,
        AppID = 69,
        ViewMode = 71,
        CircleZoom = 72,
        FastZoom = 73,
        UCSICON = 74,
        SnapOnOff = 75,
        GridOnOff = 76,
        SnapStyle = 77,
        SnapIsopair = 78,
        OrthographicType = 79,
        RenderMode = 281,
        /// <summary>
        /// Same pattern as the view table: tens digit selects X, Y or Z, last digit the vector, so
        /// 132 is Z of vector 2.
        /// </summary>
        X0_UCS = 110,
        Y0_UCS = 120,
        Z0_UCS = 130,
        X1_UCS = 111,
        Y1_UCS = 121,
        Z1_UCS = 131,
        X2_UCS = 112,
        Y2_UCS = 122,
        Z2_UCS = 132,
        UCSElevation = 146,
        UCSHandle = 345,
        UCSBaseHandle = 346
    }
}
