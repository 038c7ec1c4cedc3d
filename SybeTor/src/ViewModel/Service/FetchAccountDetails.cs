/*
 * Downloads an XML document from a given URL and copies selected child elements of its root into a
 * new Account, which is returned once the download and parsing finish. The work runs inside
 * Task.Run and is awaited, so an HTTP or XML parsing failure reaches the caller as an exception
 * instead of returning a partly filled account. Certificate and private key text also get their
 * line endings converted and are passed to UtilsHelper file helpers as each is read.
 */
using OpenVocManager;
using OpenVocUtils;
using System;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Xml;

namespace SybeTor.ViewModel.Service
{
    public static class FetchAccountDetails
    {
        public static async Task<Account> fetchAccount(String url)
        {
            // The account is created outside the task so the lambda fills this same instance,
            // which is returned after the await; fields whose elements are missing or empty keep
            // their default values.
            Account account = new Account();
            
             await Task.Run(async () =>{

                using (HttpClient client = new HttpClient())
                {
                    String response = await client.GetStringAsync(url).ConfigureAwait(false);
                    
                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(response);

                    // Only direct children of the root element are examined, so nested elements
                    // are not seen; a repeated element name overwrites the earlier value.
                    foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                    {
                        switch (node.Name)
                        {
                            case "certificate":
                                String certificateValue;
                                if ((certificateValue= node.InnerText) != null && certificateValue.Length > 0) {
                                    // Each bare "\n" becomes the platform line ending, so on
                                    // Windows "a\nb" becomes "a\r\nb"; the certificate is stored
                                    // untrimmed, unlike the private key below.
                                    StringBuilder cert = new StringBuilder(certificateValue, certificateValue.Length);
                                    cert.Replace("\n", Environment.NewLine);
                                    account.Certificate = cert.ToString();

                                    UtilsHelper.CreateCertFile(account.Certificate);
                                }

                                break;

                            case "privatekey":
                                String privateKeyValue;
                                if ((privateKeyValue = node.InnerText) != null && privateKeyValue.Length > 0)
                                {
                                    StringBuilder key = new StringBuilder(privateKeyValue, privateKeyValue.Length);
                                    key.Replace("\n", Environment.NewLine);
                                    // Trimming removes leading and trailing whitespace, including
                                    // a final line break, before the key is stored and passed on.
                                    account.PrivateKey = key.ToString().Trim();

                                    UtilsHelper.CreatePrivateKeyFile(account.PrivateKey);
                                }

                                break;

                            case "username":
                                String usernameValue;
                                if ((usernameValue = node.InnerText) != null && usernameValue.Length > 0)
                                {
                                    account.Username = usernameValue;
                                }
                                break;

                            case "password":
                                String passwordValue;
                                if ((passwordValue = node.InnerText) != null && passwordValue.Length > 0)
                                {
                                    account.Password = passwordValue;
                                }

                                break;

                            case "expiry":
                                String expiryValue;
                                if ((expiryValue = node.InnerText) != null && expiryValue.Length > 0)
                                {
                                    account.Dtexpiry = expiryValue;
                                }

                                break;

                            case "subscription":
                                String subscriptionValue;
                                if ((subscriptionValue = node.InnerText) != null && subscriptionValue.Length > 0)
                                {
                                    account.AccountType = subscriptionValue;
                                }

                                break;

                            default:
                                // continue moves on to the next child node, so unrecognised
                                // elements leave the account unchanged.
                                continue;
                        }
                    }
                }
            });
            return account;
        }
    }
}
