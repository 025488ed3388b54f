using System;

namespace JALVETOR.Amalgamate
{
  /// <summary>
  /// An FTP login, upload or directory request that the server refused or that did not get through.
  /// </summary>
  public class FtpException : ApplicationException
  {
    public FtpException(string message) : base(message)
    {
    }
  }
}
