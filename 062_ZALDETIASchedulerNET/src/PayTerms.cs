/*
 * Holds one payment-terms record: a Guid ID, a code, terms text, an abbreviation, a discount
 * percent, a discount day, an invoice day and notes. Each is stored in a private field behind a
 * plain get/set property, with no validation and no calculation. A new instance starts with an
 * empty Guid, null strings and zero numbers.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	using System.Data.SqlClient;
	using ZALDETIA.CommonLibrary;

	/// <summary>
	/// Summary description for PayTerms.
	/// </summary>
	public class PayTerms
	{
		// members
		private Guid m_gID;
		private string m_sCode;
		private string m_sTerms;
		private string m_sAbbrev;
		/// <summary>
		/// Stored exactly as assigned; nothing here scales it or checks its range.
		/// </summary>
		private double m_fDiscountPct;
		private int m_iDiscountDay;
		/// <summary>
		/// Plain integer with no range check, like DiscountDay.
		/// </summary>
		private int m_iInvoiceDay;
		private string m_sNotes;

		#region Construction

		public PayTerms()
		{
			m_gID = Guid.Empty;
			m_sCode = null;
			m_sTerms = null;
			m_sAbbrev = null;
			m_fDiscountPct = 0;
			m_iDiscountDay = 0;
			m_iInvoiceDay = 0;
			m_sNotes = null;
		}

		#endregion

		#region string Overrides

		public override string ToString()
		{
			// Shows the code, so an instance whose Code is unset displays as null.
			return m_sCode;
		}

		#endregion
	
		#region Properties

		public Guid ID
		{
			get 
			{
				return m_gID;
			}
			set
			{
				m_gID = value;
			}
		}



		public string Code
		{
			get 
			{
				return m_sCode;
			}
			set
			{
				m_sCode = value;
			}
		}

		public string Terms
		{
			get 
			{
				return m_sTerms;
			}
			set
			{
				m_sTerms = value;
			}
		}

		public string Abbreviation
		{
			get 
			{
				return m_sAbbrev;
			}
			set
			{
				m_sAbbrev = value;
			}
		}

		public double DiscountPercent
		{
			get 
			{
				return m_fDiscountPct;
			}
			set
			{
				m_fDiscountPct = value;
			}
		}



		public int DiscountDay
		{
			get 
			{
				return m_iDiscountDay;
			}
			set
			{
				m_iDiscountDay = value;
			}
		}

		public int InvoiceDay
		{
			get 
			{
				return m_iInvoiceDay;
			}
			set
			{
				m_iInvoiceDay = value;
			}
		}

		public string Notes
		{
			get 
			{
				return m_sNotes;
			}
			set
			{
				m_sNotes = value;
			}
		}

		#endregion

	}
}
