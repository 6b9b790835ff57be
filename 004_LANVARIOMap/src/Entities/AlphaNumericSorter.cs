/*
 * Orders strings in natural order. Each string is split into alternating runs of digits and
 * non-digits, and runs at the same position are compared pairwise until one differs. Digit runs
 * compare by numeric value, so "file9" sorts before "file10". Other runs use culture-sensitive
 * string comparison. If every compared run matches, the shorter string comes first.
 */
using System;
using System.Collections;

namespace LANVARIO.Map.Entities
{
    public class AlphaNumericSorter : IComparer
    {
        public int Compare(Object x, Object y)

        {
            string sX = x as string;
            // An argument that is not a string makes the method return 0, so it ranks equal to
            // anything.
            if (sX == null) return 0;
            string sY = y as string;
            if (sY == null) return 0;

            int lenX = sX.Length;
            int lenY = sY.Length;
            int indX = 0;
            int indY = 0;
            while (indX < lenX && indY < lenY)
            {
                // A run keeps going while each next character matches the run's first character in
                // being a digit or not, or until the string ends.
                char chX = sX[indX];
                char chY = sY[indY];

                // Find the parts prior to a number, if they exist 
                //    This gets the string part (even if zero length) and the number part together
                char[] numX = new char[lenX];
                int nX = 0;
                char[] numY = new char[lenY];
                int nY = 0;

                // Extract strings and move begining marker
                do
                {
                    numX[nX++] = chX;
                    ++indX;

                    if (indX >= lenX)
                        break;
                    chX = sX[indX];
                } while (Char.IsDigit(chX) == Char.IsDigit(numX[0]));

                do
                {
                    numY[nY++] = chY;
                    ++indY;

                    if (indY >= lenY)
                        break;
                    chY = sY[indY];
                } while (Char.IsDigit(chY) == Char.IsDigit(numY[0]));


                // Only a pair of digit runs takes the numeric path; a digit run against a letter
                // run is compared as text below.
                if (Char.IsDigit(numX[0]) && Char.IsDigit(numY[0]))
                {
                    // Leading zeros are stripped, so "007" ties with "7". A longer digit string is
                    // then the bigger number: "12" beats "9" by length. Equal lengths compare by
                    // character: "12" is below "19". No integer parse is done.
                    string iX = new string(numX, 0, nX).TrimStart('0');
                    string iY = new string(numY, 0, nY).TrimStart('0');
                    int resx = iX.Length != iY.Length ? iX.Length.CompareTo(iY.Length) : String.CompareOrdinal(iX, iY);
                    if (resx != 0)
                        return resx;
                }
                else
                {
                    // Compare String

                    string iX = new string(numX);
                    string iY = new string(numY);
                    int resx = iX.CompareTo(iY);

                    if (resx != 0)
                        return resx;
                }
            }
            // All compared runs matched, so total length decides: "a01" against "a1" gives 3 - 2 =
            // 1.
            return lenX - lenY;
        }

    }
}
