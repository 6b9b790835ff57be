using System.Drawing.Printing;

namespace LANVARIO.Map.Common_Helpers
{
    class PrinterHelper
    {
        /// <summary>
        /// Results are in page units times resolutionFactor; for example printable 1000x700, map
        /// 800x400 (ratio 2) and factor 1 give 1000x500, which fits, so no swap.
        /// </summary>
        public void ReCalculateMapPrintSizeBasedOnMapAspectRatio(int mapWidth, int mapHeight, bool hasTitle, PageSettings pageSettings, ref int calcPrintWidth, ref int calcPrintHeight, float resolutionFactor)
        {
            // if printable area aspect ratio is greater than map aspect ratio, then match the print height and calculate the print width
            // if printable area aspect ratio is less than map aspect ratio, then match the print width  and calculate the print height
            float mapAspectRatio = (float)mapWidth / (float)mapHeight;

            int actualPaperWidth = 0, printableWidth = 0, actualPaperHeight = 0, printableHeight = 0;

            CalculateMapPrintSize(pageSettings, hasTitle, ref actualPaperWidth, ref actualPaperHeight, ref printableWidth, ref printableHeight);

            calcPrintWidth = (int)((float)printableWidth * resolutionFactor);
            // A zero mapHeight makes the ratio infinite and the height zero; callers must pass
            // positive map sizes.
            calcPrintHeight = (int)((float)printableWidth * resolutionFactor / (float)mapAspectRatio);
            // Only when the width-matched height overflows is the height matched instead; for
            // example printable 1000x700 with a square map gives 700x700.
            if (calcPrintHeight > (float)printableHeight * resolutionFactor)
            {
                calcPrintHeight = (int)((float)printableHeight * resolutionFactor);
                calcPrintWidth = (int)((float)printableHeight * resolutionFactor * (float)mapAspectRatio);
            }
        }

        public void CalculateMapPrintSize(PageSettings pageSettings, bool hasTitle, ref int adjustedPaperWidth, ref int adjustedPaperHeight, ref int printWidth, ref int printHeight)
        {
            if (pageSettings == null)
            {
                // Without settings, landscape paper with 50 margins on every side is used.
                pageSettings = LoadDefaultPageSettings();
            }

            // trick to get width and height matching for landscape mode
            if (pageSettings.Landscape)
            {
                // PaperSize is reported in portrait, so width and height are swapped to describe
                // the page as it lies in landscape.
                adjustedPaperWidth = pageSettings.PaperSize.Height;
                adjustedPaperHeight = pageSettings.PaperSize.Width;
            }
            else
            {
                adjustedPaperWidth = pageSettings.PaperSize.Width;
                adjustedPaperHeight = pageSettings.PaperSize.Height;
            }

            // printing height would be actual paper height - top margin - bottom margin - title area height
            printWidth = adjustedPaperWidth - pageSettings.Margins.Left - pageSettings.Margins.Right;
            printHeight = adjustedPaperHeight - pageSettings.Margins.Top - pageSettings.Margins.Bottom;
            if (hasTitle)
            {
                // Reserves 48 units for the title area and its spacing below the printable height.
                printHeight = printHeight - 40 - 8;
            }
        }

        public static PageSettings LoadDefaultPageSettings()
        {
            // Default Landscape mode and 50 margin
            return new PageSettings()
            {
                Landscape = true,
                Margins =
                {
                    Top = 50,
                    Bottom = 50,
                    Left = 50,
                    Right = 50
                }
            };
        }
    }
}
