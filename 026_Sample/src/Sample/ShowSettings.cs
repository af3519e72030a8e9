/*
 * Defines the plain data the sample passes around: a set of preprocessing and recognition options,
 * a rectangle tagged with its page index and a suspicious flag, and recognition statistics.
 * Statistics values can be summed with the + operator, which adds their character counts and joins
 * their rectangle lists.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Sample
{
    /// <summary>
    /// Structure contains processing settings
    /// </summary>
    class ProcessingSettings
    {
        // Image preprocessing settings
        public Boolean DetectOrientation = false;
        public Boolean CorrectSkew = false;
        public Boolean CorrectPerspective = false;
        public Boolean CorrectMotionBlur = false;
        public Boolean CorrectIsoNoise = false;

        // Character recognition settings
        public Boolean IsRecognize = true;
        public String Language = "English";
    }

    /// <summary>
    /// Represents a rectangle of some page
    /// </summary>
    struct PageRect
    {
        /// <summary>
        /// The rectangle is built from the top-left corner x, y, the width w and the height h.
        /// </summary>
        public PageRect(int pageIndex, int x, int y, int w, int h, Boolean isSuspicious)
        {
            this.PageIndex = pageIndex;
            this.Rect = new Rectangle(x, y, w, h);
            this.IsSuspicious = isSuspicious;
        }
        public Int32 PageIndex;
        public Rectangle Rect;
        public Boolean IsSuspicious;
    };

    /// <summary>
    /// Text recognition statistics
    /// </summary>
    struct RecognitionStatistics
    {
        /// <summary>
        /// Returns a new value whose counts are the sums, so 10 total and 2 suspicious plus 5 and 1
        /// gives 15 and 3. The rectangles go into a fresh list with a's entries first, and that
        /// list stays null only when both inputs are null. Processing time and images are left at
        /// their defaults.
        /// </summary>
        public static RecognitionStatistics operator+(RecognitionStatistics a, RecognitionStatistics b)
        {
            RecognitionStatistics c = new RecognitionStatistics();
            c.TotalCharsCount = a.TotalCharsCount + b.TotalCharsCount;
            c.SuspiciousCharsCount = a.SuspiciousCharsCount + b.SuspiciousCharsCount;
            if(a.TotalCharsRects != null || b.TotalCharsRects != null)
            {
                c.TotalCharsRects = new List<PageRect>();
                if(a.TotalCharsRects != null)
                {
                    c.TotalCharsRects.AddRange(a.TotalCharsRects);
                }
                if(b.TotalCharsRects != null)
                {
                    c.TotalCharsRects.AddRange(b.TotalCharsRects);
                }
            }
            return c;
        }
        public Int32 TotalCharsCount;
        public List<PageRect> TotalCharsRects;
        public Int32 SuspiciousCharsCount;
        public TimeSpan TotalProcessingTime;
        public Image[] PreprocessedImages;
    };
}
