/*
 * Checks whether an update address answers over HTTP and downloads a file from it. IsURLOnline
 * sends a HEAD request and reports the outcome through its ref argument as well as its result.
 * DownloadFile saves the URL's last path segment into a given folder. Both log unexpected errors
 * through Common.objLogger and rethrow them. A WebException in IsURLOnline is the exception to
 * this: it is turned into false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.IO;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// Class with all required methods to check for software update.
    /// </summary>
    public class UpdateResource
    {
        /// <summary>
        /// List of URI status that indicates page exists
        /// </summary>
        public IEnumerable<HttpStatusCode> onlineStatusCodes = new[]
                      {
                          HttpStatusCode.Accepted,
                          HttpStatusCode.Found,
                          HttpStatusCode.OK
                      };

        /// <summary>
        ///  Method Name: isURLonline
        /// Description: This method will check if server is online or not
        /// Pass Paramters: string URL
        /// </summary>
        public bool IsURLOnline(string url, ref string statusCode)
        {
            // The value is in milliseconds, as HttpWebRequest.Timeout expects.
            int timeout = 18000 ;//18 seconds wait ;
            HttpWebRequest request = null;
            HttpWebResponse response = null;

            try
            {
                request = (HttpWebRequest)WebRequest.Create(url);
                if (request != null)
                {
                    // HEAD asks only for the headers, so the check does not download the body.
                    request.Method = "HEAD";
                    request.Timeout = timeout;
                    response = (HttpWebResponse)request.GetResponse();
                    if (response != null)
                    {
                        // statusCode is written only for Accepted, Found or OK; for any other
                        // status it keeps whatever value the caller passed in.
                        if (onlineStatusCodes.Contains(response.StatusCode))
                        {
                            statusCode = response.StatusCode.ToString();
                        }
                    }
                    // Only "OK" gives true. Accepted and Found still fill statusCode but return
                    // false.
                    if (statusCode.ToUpper() == "OK")
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                return false;
            }
            catch (WebException)
            {
                statusCode = "timeout";
                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occured in Web.IsURLOnline " + Environment.NewLine + (response != null ? response.StatusCode.ToString() : string.Empty) + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                request = null;
                if (response != null)
                {
                    // Closing the response frees the underlying connection for reuse.
                    response.Close();
                }
                response = null;
            }
        }

        /// <summary>
        /// This method will download the component from server
        /// to the specified folder
        /// </summary>
        public bool DownloadFile( string url, string storePath)
        {
            Uri websiteCore;
            string CoreFileName = "";

            System.Net.WebClient client = new System.Net.WebClient();
            try
            {
                websiteCore = new Uri(url);
                CoreFileName = Path.GetFileName(websiteCore.LocalPath);

                client.DownloadFile(new Uri(url), System.IO.Path.Combine(storePath, CoreFileName));
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Web.DownloadFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                client.Dispose();
            }
        }
        
    }
}
