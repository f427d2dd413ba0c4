/*
 * Group codes for a solid's corner coordinates; each Y code is its X code plus ten.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    enum SolidGroupCodes {
        X1 = 10,
        Y1 = 20,
        X2 = 11,
        Y2 = 21,
        X3 = 12,
        Y3 = 22
    }
}
