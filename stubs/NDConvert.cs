// Stand-in for the data framework's conversions (NDConvert): the number, or 0 where the text is not one.
namespace Solverio
{
    public static class NDConvert
    {
        public static int ToInt32(string value)
        {
            int result;
            return int.TryParse(value, out result) ? result : 0;
        }

        public static long ToInt64(string value)
        {
            long result;
            return long.TryParse(value, out result) ? result : 0;
        }
    }
}
