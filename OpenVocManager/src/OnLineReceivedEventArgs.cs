/*
 * Carries one received text line to event handlers through a read-only property.
 */
using System;

namespace OpenVocManager
{
    class OnLineReceivedEventArgs : EventArgs
    {
        string m_line;

        internal OnLineReceivedEventArgs(string line)
        {
            m_line = line;
        }
        
        public string line
        {
            get
            {
                // A null line reads as an empty string.
                return m_line == null ? "" : m_line;
            }
        }
        
    }
}
