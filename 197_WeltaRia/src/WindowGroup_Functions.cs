namespace WeltaRia
{
}
