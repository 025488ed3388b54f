using System;
using System.IO;
using System.Net;

namespace JALVETOR.Amalgamate
{
  /// <summary>
  /// An FTP connection to one host (host or host:port) with one login. Remote paths are absolute,
  /// such as "/gallery/index.html".
  /// </summary>
  public class FtpClient
  {
    private string pHost;
    private NetworkCredential pLogin;

    /// <summary>
    /// Logs in at once, so a wrong host, user or password throws FtpException here.
    /// </summary>
    public FtpClient(string host, string user, string password)
    {
      pHost = host;
      pLogin = new NetworkCredential(user, password);
      Send("/", WebRequestMethods.Ftp.PrintWorkingDirectory, null);
    }

    /// <summary>
    /// Makes the directory; one that is already there is left as it is.
    /// </summary>
    public void MakeDirectory(string remotePath)
    {
      try
      {
        Send(remotePath, WebRequestMethods.Ftp.MakeDirectory, null);
      }
      catch (FtpException)
      {
        Send(remotePath + "/", WebRequestMethods.Ftp.ListDirectory, null);
      }
    }

    public void Upload(string localFile, string remotePath)
    {
      Send(remotePath, WebRequestMethods.Ftp.UploadFile, localFile);
    }

    public void Close()
    {
      pLogin = null;
    }

    private void Send(string remotePath, string method, string localFile)
    {
      if (pLogin == null)
        throw new FtpException("The FTP connection is closed.");
      try
      {
        FtpWebRequest request = (FtpWebRequest) WebRequest.Create("ftp://" + pHost + "/" + remotePath.TrimStart('/'));
        request.Method = method;
        request.Credentials = pLogin;
        request.UseBinary = true;
        request.KeepAlive = false;
        if (localFile != null)
        {
          using (Stream upload = request.GetRequestStream())
          using (FileStream file = File.OpenRead(localFile))
            file.CopyTo(upload);
        }
        using (FtpWebResponse response = (FtpWebResponse) request.GetResponse())
          response.GetResponseStream().CopyTo(Stream.Null);
      }
      catch (Exception ex)
      {
        if (!(ex is WebException || ex is UriFormatException || ex is IOException))
          throw;
        throw new FtpException(ex.Message);
      }
    }
  }
}
