/*
 * Identifies the primitive kind an IDrawItems reports through PrimeType; DrawArc is zero, the
 * default value.
 */
namespace DorroTo.RenderControl.Primes {
    public enum PrimeTypes {
        DrawArc,
        DrawConnectionPoint,
        DrawDimensionLine,
        DrawEllipse,
        DrawEllipticalArc,
        DrawGrid,
        DrawLine,
        DrawRectangle,
        DrawRegion,
        DrawText,
        DrawImage,
        Draw3DMesh
    }
}
