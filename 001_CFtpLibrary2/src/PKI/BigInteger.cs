namespace CFtpLibrary2.PKI
{
	/// <summary>
	/// Key number handed to IKeyWriter.Write. Declaration only: no SSH key code uses it.
	/// </summary>
	public class BigInteger
	{
	}
}
