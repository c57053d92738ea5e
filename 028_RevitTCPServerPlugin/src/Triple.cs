/*
 * Holds three integers named R, G and B in one small value type.
 */
namespace RevitTCPServerPlugin
{
    public struct Triple
    {
        public int R;
        public int G;
        public int B;

        public Triple(int r, int g, int b)
        {
            R = r;
            G = g;
            B = b;
        }
    }
}
