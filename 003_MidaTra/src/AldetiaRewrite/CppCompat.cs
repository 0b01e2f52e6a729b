/*
 * C++ macro equivalents: success means a non-negative HRESULT; LOWORD and HIWORD split an int into
 * 16-bit halves, e.g. 0x00020001 gives 1 and 2.
 */
namespace MidaTra.AldetiaRewrite
{
    public static class CppCompat
    {
        public static bool SUCCEEDED(HRESULT hr) => hr >= 0;

        public static bool FAILED(HRESULT hr) => hr < 0;

        public static ushort LOWORD(int value) => (ushort)(value & 0xffff);

        public static ushort HIWORD(int value) => (ushort)((value >> 16) & 0xffff);

        internal const short VARIANT_TRUE = -1;
        internal const short VARIANT_FALSE = 0;
    }
}
