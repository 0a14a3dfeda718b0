/*
 * Checks whether an update URL answers and downloads files over HTTP. IsURLOnline_V1 sends a HEAD
 * request with an 18-second timeout, while IsURLOnline sends a GET that does not follow redirects.
 * Both report the status through the ref parameter and return true only for 200 OK. DownloadFile
 * saves a URL's resource into a folder under the last segment of its path. Failures are logged
 * through Common.objLogger and rethrown as a plain Exception carrying the message, or, in
 * IsURLOnline, the server's response body.
 */
namespace AbstractPlus.Autoupdate
{
    using System;
    using System.Net;
    using System.Linq;
    using System.IO;
    using System.Collections.Generic;

    public class UpdateResource
    {
        /// <summary>
        /// IsURLOnline_V1 copies only these codes into statusCode but returns true only for OK. A
        /// 202 Accepted response, for example, sets "Accepted" and still yields false.
        /// </summary>
        public IEnumerable<System.Net.HttpStatusCode> onlineStatusCodes = new System.Net.HttpStatusCode[]
        {   System.Net.HttpStatusCode.Accepted,
            System.Net.HttpStatusCode.Found,
            System.Net.HttpStatusCode.OK,
        };

        public bool IsURLOnline_V1(string url, ref string statusCode)
        {
            int timeout = 18000; //in miliseconds
            HttpWebRequest req = null;
            HttpWebResponse res = null;
            WebExceptionStatus we = WebExceptionStatus.Success;

            try
            {
                req = (HttpWebRequest)WebRequest.Create(url);

                if (req != null)
                {
                    req.Method = "HEAD";
                    req.Timeout = timeout;

                    // GetResponse throws a WebException for error statuses, refused connections
                    // and timeouts alike, and each of these reaches the catch that sets statusCode
                    // to "timeout".
                    res = (HttpWebResponse)req.GetResponse();

                    if (res != null && onlineStatusCodes.Contains(res.StatusCode))
                    {
                        statusCode = res.StatusCode.ToString();
                    }

                    // "OK" is the enum name of HTTP 200. For a code outside onlineStatusCodes,
                    // statusCode keeps the value the caller passed in.
                    if (statusCode.ToUpper() == "OK")
                        return true;
                    else
                        return false;
                }
                else
                {
                    return false;
                }
            }
            catch (WebException wex)
            {
                statusCode = "timeout";
                String description = we.ToString();

                throw new Exception(wex.Message);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Web.IsURLOnline " + Environment.NewLine + (res != null ? res.StatusCode.ToString() : string.Empty) + Environment.NewLine + ex.Message, true);
                throw new Exception(ex.Message);
            }
            finally
            {
                req = null;
                if (res != null)
                    res.Close();
                res = null;
            }
        }

        public bool IsURLOnline(string URL, ref string statusCode)
        {
            try
            {
                HttpWebRequest req = (HttpWebRequest)WebRequest.Create(URL.Trim());
                // With redirects turned off, a 301 or 302 comes back as the response instead of
                // being followed, so it sets statusCode and yields false.
                req.AllowAutoRedirect = false;
                req.Method = "GET";
                req.ContentType = "application/xml";
                using (HttpWebResponse resp = (HttpWebResponse)req.GetResponse())
                {
                    statusCode = resp.StatusCode.ToString();
                    if (resp.StatusCode == HttpStatusCode.OK)
                        return true;
                    return false;
                }
            }
            catch (WebException wex)
            {
                // For HTTP error statuses the server's body becomes the new exception's message.
                // When there is no response, as on a DNS failure or a timeout, wex.Message is used
                // instead.
                string responseFromServer = string.Empty;
                if (wex.Response != null)
                {
                    using (Stream responseStream = wex.Response.GetResponseStream())
                    {
                        using (StreamReader sr = new StreamReader(responseStream))
                        {
                            responseFromServer = sr.ReadToEnd();
                            Common.objLogger.Write("Problem occurred in IsURLOnline " + Environment.NewLine + wex.Message + Environment.NewLine + responseFromServer, true);
                        }
                    }
                }
                else
                {
                    Common.objLogger.Write("Problem occurred in IsURLOnline " + Environment.NewLine + wex.Message, true);
                    responseFromServer = wex.Message;
                }
                throw new Exception(responseFromServer);
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }

        public bool DownloadFile(string url, string storePath)
        {
            string fileName = "";

            System.Net.WebClient WebClient = new System.Net.WebClient();
            try
            {
                Uri uri = new Uri(url);

                fileName = Path.GetFileName(uri.LocalPath);

                WebClient.DownloadFile(new Uri(url), Path.Combine(storePath, fileName));
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Web.DownloadFile" + Environment.NewLine + ex.Message, true);
                throw new Exception(ex.Message);
            }
            finally
            {
                WebClient.Dispose();
            }
        }
    }
}
