/*
 * Downloads a short text response and splits it on hyphens into an IP value and a location value,
 * returned in a dictionary under the keys "ip" and "geoIP".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;

namespace SybeTor.ViewModel.Service
{
    public static class FetchIpAddress
    {
        public static async Task<Dictionary<string,string>> fetchIpAndCountry(String url)
        {
            Dictionary<string, string> dic = new Dictionary<string,string>();

             await Task.Run(async () => {

                using (HttpClient client = new HttpClient())
                {
                    String response = await client.GetStringAsync(url).ConfigureAwait(false);
                    // For a response "a - b" the parts are "a " and " b", trimmed to "a" and "b";
                    // parts after the second are dropped, and with no hyphen the dictionary comes
                    // back empty.
                    String[] values = response.Split('-');

                    if (values != null && (values.Count() > 1)) {
                        dic.Add("ip", values[0].Trim());
                        dic.Add("geoIP", values[1].Trim());
                    }
                }
            });

            return dic;

        }
    }
}
