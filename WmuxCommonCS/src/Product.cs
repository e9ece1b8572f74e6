/*
 * Copies the lines between a product's bracketed header and the next line starting with "[", and
 * Info joins them after the brand lines.
 */
using System;

namespace WmuxCommonCS
{
	public class Product
	{
		string[] m_ProductSection;
		string m_ProductID;

		public Product(string[] p_text, string ProductID)
		{
			try
			{
				m_ProductID = ProductID;
				int i1 = 0, i2 = 0;
				int iEnd = p_text.GetUpperBound(0);
				for (int i = 0; i <= iEnd; i++)
				{
					// The header must start the line and match case exactly. A header at index 0
					// counts as not found, because zero means unset.
					if (p_text[i].StartsWith("[" + ProductID + "]"))
					{
						i1 = i;
					}
					if (i1 > 0 && i != i1 && p_text[i].StartsWith("["))
					{
						i2 = i;
						break;
					}
				}
				if (i1 > 0 && i2 == 0)
					i2 = iEnd + 1;
				// A header at 4 with the next bracket at 8 gives 3 lines, 5..7. A header with no
				// line under it leaves Ini null.
				if ((i2 - i1 - 2) >= 0)
				{
					m_ProductSection = new String[i2 - i1 - 1];
					Array.Copy(p_text, i1 + 1, m_ProductSection, 0, i2 - i1 - 1);
				}
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
			}
		}

		public string ProductID
		{
			get
			{
				return m_ProductID;
			}
		}

		public string[] Ini
		{
			get
			{
				return m_ProductSection;
			}
		}
	}
}
