using System;

namespace JALVETOR.Dispensation
{
	/// <summary>
	/// Summary description for LicenseException.
	/// </summary>
	public class LicenseException:ApplicationException
	{

		public LicenseException(string msg):base(msg)
		{
		}

		/// <summary>
		/// Keeps the causing error available as InnerException for reporting.
		/// </summary>
		public LicenseException(string msg,Exception e):base(msg,e)
		{
		}
	}
}
