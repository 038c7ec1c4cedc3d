using OpenVocManager;
using System.Collections.Generic;

namespace SybeTor.Data
{
    /// <summary>
    /// One group of the server list: FetchServersService files each server under the key of
    /// CountryCollectionUtils whose nations hold the server's name.
    /// </summary>
    public class Country
    {
        public Country(string name)
        {
            Name = name;
        }

        public string Name { get; set; }

        public List<Server> Servers { get; } = new List<Server>();
    }
}
