/*
 * Lists DXF group codes for view table entries; the member's value, not its order, sets the code,
 * so the UCS codes can sit out of numeric order.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum EViewGroupCodes {
        ViewHeight = 40,
        ViewWidth = 41,
        LensLength = 42,
        FrontClipping = 43,
        BackClipping = 44,
        TwistAngle = 50,
        ViewMode = 71,
        AssociatedUCS = 72,
        OrthographicType = 79,
        RenderMode = 281,
        /// <summary>
        /// In the UCS codes the tens digit picks the coordinate (1 X, 2 Y, 3 Z) and the last digit
        /// picks the vector: 121 is Y of vector 1.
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
