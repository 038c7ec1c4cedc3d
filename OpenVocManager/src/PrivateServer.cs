/*
 * Holds text fields describing one server entry; every property is a plain settable string,
 * unchecked, so null or any format is kept as given.
 */
using System;

namespace OpenVocManager
{
    public class PrivateServer
    {
        public String username { get; set; }
        public String password { get; set; }
        public String ipaddress { get; set; }
        public String servername { get; set; }
        public String description { get; set; }
        public String datetimeexpiry { get; set; }
        public String email { get; set; }
        public String country { get; set; }
    }
}
