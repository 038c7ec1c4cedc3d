/*
 * Downloads an XML server list and groups its servers into Country objects by matching each
 * server's country name against the name lists in a CountryCollectionUtils instance. An XmlReader
 * walks the XML forward-only while one Server is filled from COUNTRY and IPADDRESS text. At each
 * closing SERVER tag that server is placed under the matching key, and a fresh Server is started.
 * The Elements value records which field the next text node belongs to and is cleared on every end
 * tag. Countries appear in the result in the order their first matching server is read.
 */
using OpenVocManager;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using SybeTor.Data;
using SybeTor.Utils;
using SybeTor.Properties;

namespace SybeTor.ViewModel.Service
{
    public static class FetchServersService
    {
        public static async Task<ObservableCollection<Country>> FetchServers(String url) {

            ObservableCollection<Country> countries = new ObservableCollection<Country>();
            // Each entry maps a key, used as the Country name, to the list of server country names
            // grouped under it.
            CountryCollectionUtils<string, List<string>> countryCollection = new CountryCollectionUtils<string, List<string>>();

            using (HttpClient client = new HttpClient()) {
                // The download finishes before the task starts; parsing then runs on a pool thread
                // after a one-second delay, and the method completes only after both.
                String response = await client.GetStringAsync(url).ConfigureAwait(false);

                 await Task.Run(async () => {
                    await Task.Delay(TimeSpan.FromSeconds(1));
                    using (XmlReader reader = XmlReader.Create(new StringReader(response)))
                    {
                        if (reader != null)
                        {
                            Elements element = Elements.nil;
                            Server server = new Server();

                            while (reader.Read())
                            {
                                switch (reader.NodeType)
                                {
                                    case XmlNodeType.Element:

                                        // Only one field is tracked at a time: a start tag is
                                        // recorded only while nothing is pending, and any other
                                        // tag name leaves it unset so its text is ignored.
                                        if (element == Elements.nil)
                                        {
                                            if (reader.Name == "COUNTRY")
                                            {
                                                element = Elements.Nation;
                                            }
                                            else if (reader.Name == "IPADDRESS")
                                            {
                                                element = Elements.IPAddress;
                                            }
                                        }

                                        break;

                                    case XmlNodeType.Text:

                                        if (element == Elements.Nation)
                                        {
                                            server.Name = reader.Value.Trim();
                                            // The flag resource path is built from the lower-cased
                                            // name with spaces turned into underscores, so "United
                                            // Kingdom" gives ".../flags/united_kingdom_flag.png".
                                            server.Icon = "pack://application:,,,/Resources/images/flags/" + server.Name.ToLower().Replace(" ", "_") + "_flag.png";
                                        }
                                        else if (element == Elements.IPAddress)
                                        {
                                            // A server may carry several IPADDRESS elements; each
                                            // trimmed value is appended.
                                            server.IpList.Add(reader.Value.Trim());
                                        }

                                        break;

                                    case XmlNodeType.ProcessingInstruction:
                                        break;
                                    case XmlNodeType.Comment:
                                        break;
                                    case XmlNodeType.EndElement:

                                        // Only the closing SERVER tag commits the server; closing
                                        // COUNTRY or IPADDRESS tags just clear the pending field
                                        // below.
                                        if (reader.Name == "SERVER")
                                        {
                                            foreach (KeyValuePair<string, List<string>> entry in countryCollection)
                                            {

                                                foreach (string nation in entry.Value)
                                                {

                                                    if (nation == server.Name)
                                                    {
                                                        // A server whose name matches but has no addresses
                                                        // is dropped, because it is replaced below without
                                                        // being added. Each break here leaves only the loop
                                                        // over names; the outer loop still checks the
                                                        // remaining entries.
                                                        if (server.IpList.Count == 0)
                                                        {
                                                            break;
                                                        }

                                                        // Servers under the same key share one Country; a
                                                        // new one is created and appended only when none
                                                        // exists yet.
                                                        Country country = countries.FirstOrDefault(x => x.Name == entry.Key);

                                                        if (country != null)
                                                        {
                                                            country.Servers.Add(server);
                                                            break;
                                                        }

                                                        country = new Country(entry.Key);
                                                        country.Servers.Add(server);
                                                        countries.Add(country);
                                                        break;
                                                    }

                                                }
                                            }
                                            // A fresh instance starts the next server whether or
                                            // not the last one matched, so its name and address
                                            // list never carry over.
                                            server = new Server();
                                        }

                                        element = Elements.nil;

                                        break;

                                    case XmlNodeType.XmlDeclaration:
                                        break;

                                }

                            }
                        }
                    }
                });

                return countries;
            }
        }

        /// <summary>
        /// Marks whose text the reader expects next; nil means none.
        /// </summary>
        enum Elements
        {
            nil,
            Nation,
            IPAddress
        }
    }
}
