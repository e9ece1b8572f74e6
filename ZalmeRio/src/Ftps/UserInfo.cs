/*
 * Describes one FTPS account: name, home folder, speed limit and a salted SHA-256 password hash.
 * SetPassword picks a random 4-byte salt, stores it as 8 hex digits and hashes the salt followed
 * by the password. PasswordValid recomputes the hash with the stored salt and compares it.
 */
using System;
using System.Security.Cryptography;
using SBRandom;
using SBUtils;

namespace ZalmeRio.Ftps
{
	public class UserInfo
	{
		private string m_Name = "";
		private string m_PasswordSalt = "";
		private string m_PasswordHash = "";
		private string m_HomeDirectory = "";
		private int m_SpeedLimit = 0;

		#region User properties
		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}
		public string PasswordSalt
		{
			get { return m_PasswordSalt; }
			set { m_PasswordSalt = value; }
		}
		public string PasswordHash
		{
			get { return m_PasswordHash; }
			set { m_PasswordHash = value; }
		}
		public string HomeDirectory
		{
			get { return m_HomeDirectory; }
			set { m_HomeDirectory = value; }
		}
		public int SpeedLimit
		{
			get { return m_SpeedLimit; }
			set { m_SpeedLimit = value; }
		}
		public bool Anonymous
		{
			// Compares the name case-insensitively, unlike the exact match in
			// DefaultSettings.FindUser.
			get { return m_Name.ToLower().Equals("anonymous"); }
		}
		#endregion
		#region User password methods
		/// <summary>
		/// Calling it again replaces both salt and hash, so the previous password no longer
		/// validates.
		/// </summary>
		public void SetPassword(string Password)
		{
			byte[] salt = new byte[4];
			SBRandom.__Global.SBRndGenerate(ref salt, 4);

			PasswordSalt = "";
			for (int i = 0; i < 4; i++)
				PasswordSalt += salt[i].ToString("X2");

			PasswordHash = CalcPasswordHash(PasswordSalt, Password);
		}

		public bool PasswordValid(string Password)
		{
			return PasswordHash.Equals(CalcPasswordHash(PasswordSalt, Password));
		}

		/// <summary>
		/// Each character becomes one byte holding its low 8 bits; for example 'A' becomes 0x41.
		/// The result is 64 uppercase hex digits with the dashes removed.
		/// </summary>
		private string CalcPasswordHash(string Salt, string Password)
		{
			string salted = Salt + Password;
			byte[] saltedbuf = new byte[salted.Length];
			for (int i = 0; i < salted.Length; i++)
				saltedbuf[i] = (byte)salted[i];

			using (SHA256 sha = SHA256.Create())
			{
				byte[] hash = sha.ComputeHash(saltedbuf);
				return BitConverter.ToString(hash).Replace("-", "");
			}
		}
		#endregion
	}
}
