namespace Terrain5 {
}
