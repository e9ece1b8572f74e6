/*
 * Merges the OEM section and the product sections of the decrypted info lines into two lookup
 * arrays, local and remote, and answers key queries from them. The constructor loads AESTreat and
 * OEM and fills the local array with the OEM lines only. Refresh later appends product lines,
 * rebuilding the products only when an ID changes. GetKey scans one array for a key line and
 * strips the name and quotes from it. Failures go out through the ref flag and error number, and
 * exceptions are logged rather than thrown.
 */
using System;

namespace WmuxCommonCS
{
	public class Info
	{
		AESTreat m_AES;
		OEM m_OEM;
		Product m_ProductLocal;
		Product m_ProductRemote;
		string[] m_SectionLocal;
		string[] m_SectionRemote;

		/// <summary>
		/// Returns true when OEM or product data was rebuilt on this call. The ref outputs are
		/// reset at entry, so they describe only this call.
		/// </summary>
		public bool Refresh(string OEM, string ProductIDLocal, string ProductIDRemote, ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber)
		{
			bool fNewInfo = false;
			try
			{
				p_failureOccurred = false;
				p_errNumber = GlobalConsts.eErrorsNumbers.eNoError;
				if (m_AES == null)
				{
					m_AES = new AESTreat (ref p_failureOccurred, ref p_errNumber);
					if (m_AES.INI.Length > 1)
					{
						m_OEM = new OEM (OEM, m_AES.INI, ref p_failureOccurred, ref p_errNumber);
						fNewInfo = true;
					}
				}
				else
				{
					if (p_failureOccurred == false)
					{
						if (m_AES.INI.Length > 1)
						{
							if (m_OEM == null)
							{
								m_OEM = new OEM (OEM, m_AES.INI, ref p_failureOccurred, ref p_errNumber);
								fNewInfo = true;
							}
							// Both products are rebuilt together when either ID is empty, has no
							// cached product, or differs from the cached product's ID.
							if (NeedProduct(ref m_ProductLocal, ProductIDLocal) || NeedProduct(ref m_ProductRemote, ProductIDRemote))
							{
								fNewInfo = true;
								// A single given ID serves both sides: with only the local ID set,
								// the remote product uses it too, and the reverse.
								if (ProductIDLocal != "")
								{
									m_ProductLocal = new Product (m_AES.INI, ProductIDLocal);
									if (ProductIDRemote != "")
									{
										m_ProductRemote = new Product (m_AES.INI, ProductIDRemote);
									}
									else
									{
										m_ProductRemote = new Product (m_AES.INI, ProductIDLocal);
									}
								}
								else
								{
									if (ProductIDRemote != "")
									{
										m_ProductLocal = new Product (m_AES.INI, ProductIDRemote);
										m_ProductRemote = new Product (m_AES.INI, ProductIDRemote);
									}
									else
									{
										p_failureOccurred = true;
										p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyProductID;
										ErrorLogger.addToLog("Info:Constructor", "Product Not identified");
									}
								}
								if (m_OEM.INI != null && m_OEM.INI.Length > 1)
								{
									if (fNewInfo)
									{
										if (m_ProductLocal.Ini != null)
										{
											// Adding both upper bounds plus two equals the sum of
											// the two lengths, so there is no spare slot. For
											// example, 3 OEM lines (upper 2) and 4 product lines
											// (upper 3) give 2+3+2 = 7 slots, with the product
											// starting at index 3.
											m_SectionLocal = new string[m_OEM.INI.GetUpperBound (0) + m_ProductLocal.Ini.GetUpperBound (0) + 2];
											m_OEM.INI.CopyTo (m_SectionLocal, 0);
											m_ProductLocal.Ini.CopyTo (m_SectionLocal, m_OEM.INI.GetUpperBound (0) + 1);
										}
										if (m_ProductRemote.Ini != null)
										{
											m_SectionRemote = new string[m_OEM.INI.GetUpperBound (0) + m_ProductRemote.Ini.GetUpperBound (0) + 2];
											m_OEM.INI.CopyTo (m_SectionRemote, 0);
											m_ProductRemote.Ini.CopyTo (m_SectionRemote, m_OEM.INI.GetUpperBound (0) + 1);
										}
									}
								}
								else
								{
									p_failureOccurred = true;
									p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyOEMInInfoRefresh;
								}
							}
						}
						else
						{
							p_failureOccurred = true;
							p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyAESInInfoRefresh;
						}
					}
				}
				return fNewInfo;
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				return false;
			}
		}

		/// <summary>
		/// Local 0 reads the remote array and 1 reads the local one. Any other value returns null,
		/// as does reaching a null entry or the end without a match. A missing array returns "",
		/// and an exception is logged and also returns "".
		/// </summary>
		public string GetKey(string Name, int Local, bool modeExact)
		{
			try
			{
				string Result = "";
				switch (Local)
				{
				case 0:
					if (m_SectionRemote != null)
					{
						for (int i = 0; i <= m_SectionRemote.GetUpperBound(0); i++)
						{
							if (m_SectionRemote[i] == null)
							{
								return null;
							}
							if (modeExact)
							{
								// Exact mode needs the line to start with Name=. Every Name= and
								// every quote is then removed and outer spaces and quotes trimmed,
								// so Port="80" gives 80.
								if (m_SectionRemote[i].IndexOf(Name + "=", StringComparison.Ordinal) == 0)
								{
									Result = m_SectionRemote[i].Replace(Name + "=", "");
									if (m_SectionRemote[i].IndexOf("\"", StringComparison.Ordinal) != -1)
									{
										Result = Result.Replace("\"", "");
									}
									return Result.TrimStart(new [] {' ', '"'}).TrimEnd(new[] { ' ', '"' });
								}
							}
							else
							{
								// Substring mode takes the first line holding Name anywhere, so a
								// shorter name can match a longer key.
								if (m_SectionRemote[i].IndexOf(Name, StringComparison.Ordinal) != -1)
								{
									Result = m_SectionRemote[i].Replace(Name + "=", "");
									if (m_SectionRemote[i].IndexOf("\"", StringComparison.Ordinal) != -1)
									{
										Result = Result.Replace("\"", "");
									}
									return Result.TrimStart(new[] { ' ', '"' }).TrimEnd(new[] { ' ', '"' });
								}
							}
							// For the remote array, a line containing Name is still returned here
							// when the exact test above did not match it.
							if (m_SectionRemote[i].IndexOf(Name, StringComparison.Ordinal) != -1)
							{
								Result = m_SectionRemote[i].Replace(Name + "=", "");
								if (m_SectionRemote[i].IndexOf("\"", StringComparison.Ordinal) != -1)
								{
									Result = Result.Replace("\"", "");
								}
								return Result.TrimStart(new[] { ' ', '"' }).TrimEnd(new[] { ' ', '"' });
							}
						}
					}
					else
					{
						return Result;
					}
					break;
				case 1:
					if (m_SectionLocal != null)
					{
						for (int i = 0; i <= m_SectionLocal.GetUpperBound(0); i++)
						{
							if (m_SectionLocal[i] == null)
							{
								return null;
							}
							if (modeExact)
							{
								if (m_SectionLocal[i].IndexOf(Name + "=", StringComparison.Ordinal) == 0)
								{
									Result = m_SectionLocal[i].Replace(Name + "=", "");
									if (m_SectionLocal[i].IndexOf("\"", StringComparison.Ordinal) != -1)
									{
										Result = Result.Replace("\"", "");
									}
									return Result.TrimStart(new[] { ' ', '"' }).TrimEnd(new[] { ' ', '"' });
								}
							}
							else
							{
								if (m_SectionLocal[i].IndexOf(Name, StringComparison.Ordinal) != -1)
								{
									Result = m_SectionLocal[i].Replace(Name + "=", "");
									if (m_SectionLocal[i].IndexOf("\"", StringComparison.Ordinal) != -1)
									{
										Result = Result.Replace("\"", "");
									}
									return Result.TrimStart(new[] { ' ', '"' }).TrimEnd(new[] { ' ', '"' });
								}
							}
						}
					}
					else
					{
						return Result;
					}
					break;
				}
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				return "";
			}
			return null;
		}

		/// <summary>
		/// Defaults to the local array with exact matching.
		/// </summary>
		public string GetKey(string Name)
		{
			return GetKey(Name, 1);
		}

		public string GetKey(string Name, int Local)
		{
			return GetKey(Name, Local, true);
		}

		/// <summary>
		/// True when the ID is empty, no product is cached yet, or the cached product has another
		/// ID.
		/// </summary>
		private bool NeedProduct(ref Product pProduct, string ProductIDLocal)
		{
			return ((ProductIDLocal == "" || pProduct == null || pProduct.ProductID != ProductIDLocal));
		}

		public Info(string p_OEM, ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber)
		{
			try
			{
				p_failureOccurred = false;
				p_errNumber = GlobalConsts.eErrorsNumbers.eNoError;
				m_AES = new AESTreat(ref p_failureOccurred, ref p_errNumber);
				if (!p_failureOccurred)
				{
					if (m_AES.INI != null)
					{
						if (m_AES.INI.Length > 1)
						{
							m_OEM = new OEM(p_OEM, m_AES.INI, ref p_failureOccurred, ref p_errNumber);
							if (!p_failureOccurred)
							{
								if (m_OEM.INI != null && m_OEM.INI.Length > 1)
								{
									// One slot more than the OEM lines. That trailing null stops
									// GetKey's scan until Refresh replaces the array.
									m_SectionLocal = new string[m_OEM.INI.GetUpperBound(0) + 2];
									m_OEM.INI.CopyTo(m_SectionLocal, 0);
								}
								else
								{
									p_failureOccurred = true;
									p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyOEMInInfoNew;
								}
							}
							else
							{
								p_failureOccurred = true;
								p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyAESInInfoNew;
							}
						}
						else
						{
							p_failureOccurred = true;
							p_errNumber = GlobalConsts.eErrorsNumbers.eEmptyAESInInfoNew;
						}
					}
					else
					{
						p_failureOccurred = true;
						p_errNumber = GlobalConsts.eErrorsNumbers.eNullAESInInfoNew;
					}
				}
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				p_failureOccurred = true;
				p_errNumber = GlobalConsts.eErrorsNumbers.eInfoNewFailure;
			}
		}

		public string Version
		{
			get
			{
				// Returns the whole matching line, including its Version= prefix, as OEM stores
				// it.
				return m_OEM.Version;
			}
		}

		public string VersionDate
		{
			get
			{
				return m_OEM.VersionDate;
			}
		}
	}
}
