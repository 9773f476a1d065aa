namespace Geometry
{
}
