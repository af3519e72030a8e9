using System;
using System.Drawing;
using System.Collections.Generic;
using FREngine;
using System.Text;

namespace Sample.RecognizedData
{
    /**
    * Class containing a character, its position on the image and status
    */
    class Character
    {
        public Character(char ch, CharParams charParams)
        {
            _ch = ch;
            _isSuspicious = charParams.IsSuspicious;
            // Bounds are read once here. FromLTRB takes the right and bottom edges, so Left 10 and
            // Right 25 give a width of 15.
            _rect = Rectangle.FromLTRB(charParams.Left, charParams.Top, charParams.Right, charParams.Bottom);
        }

        public override string ToString()
        {
            return (Value.ToString());
        }

        public char Value
        {
            get { return (_ch); }
        }

        public bool IsSuspicious
        {
            get { return (_isSuspicious); }
        }

        /// <summary>
        /// Rectangle is a struct, so callers receive a copy and cannot move the stored bounds.
        /// </summary>
        public Rectangle Rect
        {
            get { return (_rect); }
        }

        readonly char _ch;
        readonly bool _isSuspicious;
        Rectangle _rect;
    }

    /**
    * Class containing a word - a sequence of recognized characters
    */
    class Word
    {
        /**
        * Create a Word object containing a word
        * @param startIndex Index of the character array corresponding to the beginning of the word
        * @param endIndex Index of the character array corresponding to the end of the word
        * @param Text List of recognized characters
        */
        public Word(int startIndex, int endIndex, List<Character> Text)
        {
            StringBuilder sb = new StringBuilder();
            // Both indices are inclusive, so start 3 and end 5 take three characters. An end below
            // the start gives an empty word, and an index outside the list throws.
            for (int i = startIndex; i <= endIndex; i++)
            {
                sb.Append(Text[i].Value);
            }
            // The text is fixed here, so later edits to the list do not change the word.
            _text = sb.ToString();
            _startIndex = startIndex;
            _endIndex = endIndex;
        }

        /**
        * @return Index of the character array corresponding to the beginning of the word
        */
        public int StartIndex
        {
            get { return (_startIndex); }
        }

        /**
        * @return Index of the character array corresponding to the end of the word
        */
        public int EndIndex
        {
            get { return (_endIndex); }
        }

        /**
        * @return String containing the word
        */
        public override string ToString()
        {
            return (_text);
        }

        readonly string _text;
        readonly int _startIndex;
        readonly int _endIndex;
    }
}
