/*
 * Downloads the text at the configured update URL and returns it unchanged; a failed request
 * throws instead of returning the empty initial value.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;
using SybeTor.Properties;

namespace SybeTor.ViewModel.Service
{
    public static class UpdateUtils
    {
        public static async Task<String> CheckAppUpdate() {
            string version = String.Empty;

            await Task.Run(async () => {
                using (HttpClient client = new HttpClient())
                {
                    version = await client.GetStringAsync(Settings.UpdateUrl).ConfigureAwait(false);
                }
            });

            return version;

        }
    }
}
