using System;
using System.IO;
using JALVETOR.Amalgamate;
using Xunit;

namespace Tests
{
  /// <summary>
  /// Against the local FTP server that tests/run.sh starts (user galleria, password secret).
  /// </summary>
  public class FtpTests
  {
    [Fact]
    public void UploadsIntoNewFoldersAndRefusesAWrongPassword()
    {
      string host = Environment.GetEnvironmentVariable("FTP_TEST_HOST");
      string root = Environment.GetEnvironmentVariable("FTP_TEST_ROOT");
      string folder = "/up" + Guid.NewGuid().ToString("N");
      string local = Path.GetTempFileName();
      File.WriteAllText(local, "picture bytes");

      FtpClient ftp = new FtpClient(host, "galleria", "secret");
      ftp.MakeDirectory(folder);
      ftp.MakeDirectory(folder);
      ftp.MakeDirectory(folder + "/thumbs");
      ftp.Upload(local, folder + "/thumbs/a.jpg");
      ftp.Close();
      Assert.Equal("picture bytes", File.ReadAllText(Path.Combine(root, folder.TrimStart('/'), "thumbs", "a.jpg")));
      Assert.Throws<FtpException>(() => ftp.Upload(local, folder + "/b.jpg"));

      Assert.Throws<FtpException>(() => new FtpClient(host, "galleria", "wrong"));
    }
  }
}
