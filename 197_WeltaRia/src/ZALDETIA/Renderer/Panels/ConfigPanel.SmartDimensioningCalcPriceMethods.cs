namespace ZALDETIA.Renderer.Panels
{
}
