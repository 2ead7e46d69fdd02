/*
 * Holds four 32-bit ints, Left, Top, Right, Bottom, laid out in that order with 4-byte packing: 16
 * bytes.
 */
namespace Terrain5 {
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack = 4)]
    [System.Runtime.InteropServices.Guid("FDD4BE1A-FBE6-450B-AB6C-2AFEC6BB6280")]
    public struct Rect {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }
}
