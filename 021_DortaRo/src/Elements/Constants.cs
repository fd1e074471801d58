namespace DortaRo.Elements
{
}
