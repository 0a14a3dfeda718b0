/*
 * Wraps FtpWebRequest to list, download and upload files with one fixed set of credentials, and
 * adds an HTTP reachability probe. Each transfer method takes its own target URL, builds a new
 * request with no proxy in binary mode, and releases the response and streams in a finally block.
 * Server status text comes back through ref parameters. Download failures of the network or disk
 * kind return false, while other errors are logged and rethrown.
 */
using System;
using System.Net;
using System.IO;
using System.Collections.Generic;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// This class performs File transfer futures
    /// </summary>
    public class FTP
    {
        /// <summary>
        /// FTP Parameters
        /// </summary>
        private string ftpURL;
        /// <summary>
        /// Sent as a NetworkCredential with every FTP request built in this class.
        /// </summary>
        private string ftpUserID ;
        private string ftpPassword;

        /// <summary>
        /// This method will create a FTP object and intialize its parameter
        /// </summary>
        /// <param name="URL"></param>
        /// <param name="userID"></param>
        /// <param name="password"></param>
        public FTP(string URL, string userID, string password)
        {
            // Only stores the values; no connection is made until a transfer method runs.
            this.ftpURL = URL;
            this.ftpUserID = userID;
            this.ftpPassword = password;
        }

        /* Below methods check whether the server is online.*/
        /// <summary>
        /// Checks whether latest file transfer service is online
        /// </summary>
        /// <param name="response">Response returned from the server</param>
        /// <returns>Returns true if the server is available/returns false if the server not available</returns>
        public bool IsOnline(ref string response)
        {
            /*******************
            http://www.google.com
            return <= true - If connect is succeeded.
            return <= false - If connect is unsuccessful
            ********************/
            string url = "http://www.google.com";
            HttpWebRequest request = null;
            HttpWebResponse objResponse = null;

            try
            {
                // Tests general internet access with a plain HTTP GET to a fixed public web
                // address, not to the FTP server. KeepAlive is off so the connection is not held
                // for reuse.
                request = (HttpWebRequest)WebRequest.Create(url);
                request.KeepAlive = false;
                objResponse = (HttpWebResponse)request.GetResponse();
                
                response= objResponse.StatusCode.ToString();
                // StatusCode.ToString() is "OK" only for HTTP 200. Error statuses normally make
                // GetResponse throw a WebException, which the catch turns into false with the
                // message placed in response.
                if (response == "OK")
                {
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                response = ex.Message;
                Common.objLogger.Write("Problem occurred in FTP.IsOnline " + ex.Message , true);
                return false;
            }
            finally
            {
                if (objResponse != null)
                {
                    objResponse.Close();
                }
            }

        }

        /* Below section maintains all download methods.*/
        /// <summary>
        /// This method will obtain file list on the FTP server
        /// </summary>
        /// <param name="ftpURL"></param>
        /// <param name="ftpResponse"></param>
        /// <returns></returns>
        public DataTable GetFileList(string ftpURL, ref string ftpResponse)
        {
            FtpWebRequest objrequest = null;
            FtpWebResponse responses = null;
            Stream responseStream = null;
            StreamReader sreader = null;
            DataTable objDataTable = new DataTable();
            List<string> dataRow = new List<string>();

            objDataTable.Columns.Add("Filename");
            try
            {
                objrequest = (FtpWebRequest)WebRequest.Create(ftpURL);
                objrequest.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                // NLST asks the server for bare names, one per line. Each line becomes a row in
                // the single Filename column, and an empty listing gives a table with the column
                // and no rows.
                objrequest.Method = "NLST";
                objrequest.UseBinary = true;
                objrequest.KeepAlive = false;
                // Clearing Proxy sends the request directly instead of through any system proxy.
                // Passive mode makes the client open the data connection.
                objrequest.Proxy = null;
                objrequest.UsePassive = true;
                responses = (FtpWebResponse)objrequest.GetResponse();
                responseStream = responses.GetResponseStream();
                sreader = new StreamReader(responseStream);
                while (!sreader.EndOfStream)
                {
                    dataRow.Add(sreader.ReadLine());
                }
                if (dataRow.Count != 0)
                {
                    foreach (string item in dataRow)
                    {
                        objDataTable.Rows.Add(item);
                    }
                }
                return objDataTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.GetFileList " + ex.Message , true);
                throw ex; 
            }
            finally
            {
                // Disposing the reader also closes the response stream, and then the response is
                // closed. The temporary list is cleared whether or not the listing succeeded.
                if (sreader != null)
                {
                    sreader.Dispose();
                }
                if (responses != null)
                {
                    responses.Close();
                }
                dataRow.Clear();
            }
        }

        /// <summary>
        /// This method will downlaod a file from the FTP server by its URL
        /// </summary>
        /// <param name="ftpURL"></param>
        /// <param name="dumpDirectoryPath"></param>
        /// <param name="ftpResponse"></param>
        /// <returns></returns>
        public bool DownloadFile(string ftpURL, string dumpDirectoryPath, ref string ftpResponse)
        {
            int substringStartIndex = 0, substringLastIndex = 0;

            while ((substringStartIndex = ftpURL.IndexOf('/', substringStartIndex)) != -1)
            {
                substringLastIndex = substringStartIndex;
                substringStartIndex = substringStartIndex + 1;
            }
            string fileName = ftpURL.Substring(substringLastIndex + 1, ((ftpURL.Length - substringLastIndex) - 1));
            string saveFilePath = Path.Combine(dumpDirectoryPath, fileName);
            FtpWebRequest request = null;
            FtpWebResponse response = null;
            FileStream writeStream = null;
            Stream readStream = null;
            // Data is copied in 2048-byte chunks until Read returns 0, and FileMode.Create
            // replaces any existing file with the same name.
            byte[] buffer = new byte[2048];
            int size = 0;

            try
            {
                request = (FtpWebRequest)WebRequest.Create(ftpURL);
                request.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                request.Method = "RETR";
                request.UseBinary = true;
                request.KeepAlive = false;
                request.Proxy = null;
                using (response = (FtpWebResponse)request.GetResponse())
                {
                    using (readStream = response.GetResponseStream())
                    {
                        using (writeStream = new FileStream(saveFilePath, FileMode.Create, FileAccess.ReadWrite))
                        {
                            size = readStream.Read(buffer, 0, buffer.Length);
                            while (size > 0)
                            {
                                writeStream.Write(buffer, 0, size);
                                size = readStream.Read(buffer, 0, buffer.Length);
                            }
                            // ftpResponse receives the server status text only after the whole
                            // file has been written.
                            ftpResponse = response.StatusDescription;
                        }
                    }
                }
                return true;
            }
            catch (WebException ex)
            {
                // A network failure returns false with the message in ftpResponse. A disk error
                // returns false and leaves ftpResponse unchanged. Anything else is logged and
                // rethrown.
                ftpResponse = ex.Message;
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + ex.Message , true);
                return false;
            }
            catch (IOException ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + ex.Message , true);
                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FTP.DownloadFile " + ex.Message , true);
                throw ex;
            }
            finally
            {
                if (request != null)
                {
                    // Abort releases the request's connection. The response and streams were
                    // already closed by the using blocks, and closing or disposing them again has
                    // no further effect.
                    request.Abort();
                }
                if (response != null)
                {
                    response.Close();
                }
                if (writeStream != null)
                {
                    writeStream.Dispose();
                }
                if (readStream != null)
                {
                    readStream.Dispose();
                }
            }
        }

        public bool UploadFile(string ftpURL, string fileName, ref string ftpResponse, string UploadDirectory = "")
        {
            string uploadUrl = string.Empty;
            string tempUserFileName = string.Empty;
            Stream requestStream = null;
            FtpWebRequest ftpRequest = null;
            FtpWebResponse ftpResponses = null;
            byte[] fileContents = null;
            try
            {
                tempUserFileName = new FileInfo(fileName).Name;
                uploadUrl = string.Format("{0}{1}/{2}", ftpURL, UploadDirectory, tempUserFileName);
                ftpRequest = (FtpWebRequest)WebRequest.Create(uploadUrl);
                ftpRequest.Proxy = null;
                ftpRequest.Method = WebRequestMethods.Ftp.UploadFile;
                ftpRequest.Credentials = new NetworkCredential(ftpUserID, ftpPassword);
                ftpRequest.UseBinary = true;
                ftpRequest.UsePassive = true;
                // Read file content to byte array
                fileContents = File.ReadAllBytes(fileName);

                // The whole file is held in memory, and ContentLength is set to its exact byte
                // count before the request stream is opened and written in one call.
                ftpRequest.ContentLength = fileContents.Length;
                requestStream = ftpRequest.GetRequestStream();
                requestStream.Write(fileContents, 0, fileContents.Length);
                requestStream.Close();

                // GetResponse completes the upload and passes the status text back. The method
                // either returns true or throws.
                ftpResponses = (FtpWebResponse)ftpRequest.GetResponse();
                ftpResponse = ftpResponses.StatusDescription;
                return true;
            }
            catch (Exception ex)
            {
                 Common.objLogger.Write("Problem occurred in FTP.UploadFile " + ex.Message , true);
                throw ex;
            }
            finally
            {
                if (requestStream != null)
                {
                    // Closing requestStream a second time after the normal close has no further
                    // effect.
                    requestStream.Close();
                }
                if (ftpResponses != null)
                {
                    ftpResponses.Close();
                }
            }
        }

    }
}
