/*
 * Wraps FtpWebRequest calls against one server account: a directory listing, the download of a
 * single file into a local folder, and the upload of a local file, plus an HTTP reachability
 * probe. The credentials are fixed at construction and applied to each request, while the URL is
 * passed on every call. Each FTP request turns off the proxy and uses binary mode. Failures are
 * logged through Common.objLogger, then either reported as false with a message or rethrown,
 * depending on the method and the exception type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.IO;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    public class FTP
    {
        private string ftpURL;
        /// <summary>
        /// The user name and password are shared by every FTP request this instance sends, wrapped
        /// in a new NetworkCredential each time.
        /// </summary>
        private string ftpUserID;
        private string ftpPassword;

        public FTP(string URL, string userID, string password)
        {
            ftpURL = URL;
            ftpUserID = userID;
            ftpPassword = password;
        }

        /// <summary>
        /// Check if computer is on line
        /// </summary>
        /// <returns></returns>
        public bool IsOnline(ref string response)
        {
            // Reachability is judged by a GET to one public web site, so a false result can mean
            // that site is unreachable rather than the FTP server.
            string strGooglePath = "http://www.google.com";
            HttpWebRequest hwrOnlineStatus = null;
            HttpWebResponse hwrOnLineResp = null;
            try
            {
                hwrOnlineStatus = (HttpWebRequest)WebRequest.Create(strGooglePath);
                hwrOnlineStatus.KeepAlive = false;
                // HttpWebRequest throws WebException for error statuses and network failures, so
                // those cases land in the catch and return false with the exception text in
                // response.
                hwrOnLineResp = (HttpWebResponse)hwrOnlineStatus.GetResponse();
                response = hwrOnLineResp.StatusCode.ToString();
                // StatusCode.ToString gives the enum name, so only a 200 response yields "OK".
                // Other success codes, such as 204, return false.
                if (response == "OK")
                    return true;
                return false;
            }
            catch (Exception ex)
            {
                response = ex.Message;
                Common.objLogger.Write("Problem occurred in FTP.IsOnline " + ex.Message, true);
                return false;
            }
            finally
            {
                if (hwrOnLineResp != null)
                    hwrOnLineResp.Close();
            }
        }

        /// <summary>
        /// Gets a list of file from remote folder.
        /// </summary>
        /// <returns></returns>
        public DataTable GetFileList(string ftpURL, ref string ftpResponse)
        {
            // Each listing line becomes one row in the single Filename column. An empty folder
            // gives a table with the column and no rows.
            DataTable dtListOfFiles = new DataTable();
            dtListOfFiles.Columns.Add("Filename"); 
            FtpWebResponse listResponse = null;
            StreamReader reader = null;
            List<string> list = new List<string>();
            try
            {
                FtpWebRequest ftp = (FtpWebRequest)WebRequest.Create(ftpURL);
                ftp.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                // ListDirectory returns bare names, one per line, without sizes or other details.
                ftp.Method = WebRequestMethods.Ftp.ListDirectory;
                ftp.UseBinary = true;
                ftp.KeepAlive = false;
                ftp.Proxy = null;
                ftp.UsePassive = true;
                listResponse = (FtpWebResponse)ftp.GetResponse();
                reader = new StreamReader(listResponse.GetResponseStream());

                while (!reader.EndOfStream)
                {
                    list.Add(reader.ReadLine());
                }
                if (list.Count > 0)
                {
                    foreach (string value in list)
                    {
                        dtListOfFiles.Rows.Add(value);
                    }
                }
                return dtListOfFiles;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.GetFileList " + ex.Message, true);
                // Errors are logged and rethrown, and ftpResponse is left as the caller passed it.
                throw ex;
            }
            finally 
            {
                if (reader != null)
                    reader.Dispose();
                if (listResponse != null)
                    listResponse.Close();
                list.Clear();
            }
        }

        /// <summary>
        /// Download the zip file from remore folder.
        /// </summary>
        /// <param name="ftpURL"></param>
        /// <param name="dumpDirectoryPath"></param>
        /// <param name="ftpResponse"></param>
        /// <returns></returns>
        public bool DownloadFile(string ftpURL, string dumpDirectoryPath, ref string ftpResponse)
        {
            int count = 0;
            int lastFoundAt = 0;
            //get the last hit of / in the url
            while ((count = ftpURL.IndexOf('/', count)) != -1)
            {
                lastFoundAt = count;
                count ++;
            }
            //Get the zip file name. string after /
            string ZippedFileName = ftpURL.Substring(lastFoundAt + 1, ftpURL.Length - lastFoundAt-1);
            string FullZIPedFilePath = Path.Combine(dumpDirectoryPath, ZippedFileName);

            //Declare all variable to null
            FtpWebRequest request = null;
            FtpWebResponse response = null;
            FileStream fs = null;
            Stream responseStream = null;
            byte[] bResponse = new byte[1000];
            // The copy loop reads up to 2048 bytes per pass into buffer.
            byte[] buffer = new byte[2048];
            try
            {
                //Request the resource to download update from remote connection
                request = (FtpWebRequest)WebRequest.Create(ftpURL);
                request.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                request.Method = WebRequestMethods.Ftp.DownloadFile;
                request.UseBinary = true;
                request.KeepAlive = false;
                request.Proxy = null;
                int readCount;
                using (response = (FtpWebResponse)request.GetResponse())
                using (responseStream = response.GetResponseStream())
                using (fs = new FileStream(FullZIPedFilePath, FileMode.Create, FileAccess.ReadWrite))
                {
                    readCount = responseStream.Read(buffer, 0, buffer.Length);
                    // Read returns 0 only at end of stream, so the loop copies the whole body
                    // whatever the chunk sizes.
                    while (readCount > 0)
                    {
                        fs.Write(buffer, 0, readCount);
                        readCount = responseStream.Read(buffer, 0, buffer.Length);
                    }

                    ftpResponse = response.StatusDescription;
                }
                return true;
            }
            catch (WebException wex)
            {
                // Server and network errors become a false result, with the message in
                // ftpResponse.
                ftpResponse = wex.Message;
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + wex.Message, true);
                return false;
            }
            catch (IOException ioex)
            {
                // Local file errors, such as a locked or unwritable target, also return false, but
                // ftpResponse is not set here.
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + ioex.Message, true);
                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + ex.Message, true);
                throw ex;
            }
            finally
            {
                //Clean up
                if (request != null)
                    request.Abort();
                if (response != null)
                    response.Close();
                if (fs != null)
                    fs.Dispose();
                if (responseStream != null)
                    responseStream.Dispose();
            }
        }

        /// <summary>
        /// Upload the the file to remote folder
        /// </summary>
        /// <param name="ftpURL"></param>
        /// <param name="fileName"></param>
        /// <param name="ftpResponse"></param>
        /// <param name="UploadDirectory"></param>
        /// <returns></returns>
        public bool UploadFile(string ftpURL, string fileName, ref string ftpResponse, string UploadDirectory = "")
        {
            string ftpFileName = string.Empty;
            string filenameToUpload = string.Empty;
            Stream requestStream = null;
            FtpWebResponse response = null;
            byte[] bytes = null;

            try
            {
                string file = fileName;
                FileInfo fileInf = new FileInfo(file);

                filenameToUpload = fileInf.Name;

                FtpWebRequest request = (FtpWebRequest)FtpWebRequest.Create(String.Format("{0}{1}/{2}", ftpURL, UploadDirectory, filenameToUpload));
                request.Proxy = null;
                request.Method = WebRequestMethods.Ftp.UploadFile;
                request.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                request.UseBinary = true;
                request.UsePassive = true;

                // The whole file is read into memory, and its length is sent as ContentLength
                // ahead of the body.
                bytes = File.ReadAllBytes(file);

                request.ContentLength = bytes.Length;

                requestStream = request.GetRequestStream();
                requestStream.Write(bytes, 0, bytes.Length);
                // Closing the request stream completes the upload body. GetResponse then returns
                // the server's final reply, whose status text goes to ftpResponse.
                requestStream.Close();

                response = (FtpWebResponse)request.GetResponse();
                ftpResponse = response.StatusDescription;
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.UploadFile " + ex.Message, true);
                // Unlike DownloadFile, every failure here is rethrown rather than reported as
                // false.
                throw ex;
            }
            finally
            {
                if (requestStream != null)
                    requestStream.Close();
                if (response != null)
                    response.Close();
            }
        }
    }
}
