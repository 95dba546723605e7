/*
 * Defines an attribute carrying one text value, set at construction and read-only afterward.
 */
using System;

namespace SharedInterfaces
{
    public class PlugInAttribute : Attribute
    {
        private string _mnuText;
        public string MenuText
        {
            get { return _mnuText; }
        }

        /// <summary>
        /// The text is stored as given, with no check for null or empty.
        /// </summary>
        public PlugInAttribute(string mnuText)
        {
            _mnuText = mnuText;
        }
    }
}
