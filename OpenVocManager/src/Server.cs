/*
 * Plain data for one listed server, with no change notification; IpList starts as an empty list
 * rather than null, so callers can add addresses at once.
 */
using System;
using System.Collections.Generic;

namespace OpenVocManager
{
    public class Server
    {
        public String Name { get; set; }
        public String Icon { get; set; }
        public List<String> IpList { get; set; } = new List<String>();
        public String SelectedIP { get; set; }
        public bool IsFree { get; set; }
        public bool IsPrivate { get; set; }
        public PrivateServer privateServer { get; set; }
    }
}
