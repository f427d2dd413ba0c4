/*
 * Creates the special order list, custom process and read-only custom process objects. Each loads
 * the assembly and class named in the app configuration and uses the object only if it implements
 * the expected interface. If a setting is empty, loading or creation throws, or the cast fails, a
 * built-in form is returned instead. A custom process that supports ordering is wired to
 * CustomProcessDoOrder, which orders a quote by ID.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.Contacts;


using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;

using ZALDETIA.RemoteDataAccessSQL;

using WeltaRia.SpecialOrder;
using WeltaRia.CenterpointResources;


namespace WeltaRia.ClientApplication {
	public partial class Form1 {
		/// <summary>
		/// The class name is matched case-insensitively and constructed with the form icon, app
		/// object, contacts object and programming points. Any exception falls through to
		/// FormSpecialOrderList.
		/// </summary>
		private ISpecialOrder CreateSpecialOrderObject() {

			ISpecialOrder form = null;
			if(AppObject.AppConfig.SpecialOrderAssembly.Length > 0 && AppObject.AppConfig.SpecialOrderListClass.Length > 0) {

				try {

					string sAssembly = AppObject.AppConfig.SpecialOrderAssembly;
					string sClassName = AppObject.AppConfig.SpecialOrderListClass;

					// load the assembly
					Assembly pa = Assembly.Load(sAssembly);

					if(pa != null) {
						object[] cParams = new object[] {Icon, AppObject, ContactsObject, m_oProgrammingPoints};
						object o = pa.CreateInstance(sClassName, true, BindingFlags.Default, null, cParams, null, null);

						if(o != null) {
							form = o as ISpecialOrder;
							if(form != null) {                                
								return form;
							}
						}
					}
				}
				catch {}
			}

			form = new FormSpecialOrderList(AppObject, m_oProgrammingPoints);

			return form;
		}
	
		/// <summary>
		/// Acts only when engineer approval on order is enabled. An already open quote is ordered
		/// directly. Otherwise the quote is loaded and registered in the quote control and m_oCQ
		/// just long enough to order it, then removed again. If loading fails, only the cursor is
		/// reset.
		/// </summary>
		private void CustomProcessDoOrder(Guid gQuoteID) {
			if(AppObject.AppConfig.SpecialOrderEngineerApprovalOnOrder) {
				bool bGetFromApp = true;
				if(m_oCQ.ContainsKey(gQuoteID)) {
					DoOrder(m_oCQ[gQuoteID].oCurrentOpenQuote, false, true, false, true);
					bGetFromApp = false;
				}
				if(bGetFromApp) {
					CurrentQuote oCQ = new CurrentQuote();
					Cursor.Current = Cursors.WaitCursor;
					if(Form_LoadQuote(gQuoteID, out clsQuotation oCurrentOpenQuote, false, true, ref oCQ)) {
						Cursor.Current = Cursors.Default;
						oCQ.eCurrentQuoteSource = CurrentQuoteSource.MyCopy;
						oCQ.oCurrentOpenQuote = oCurrentOpenQuote;
						m_oQuoteControl.AddQuote(oCurrentOpenQuote, true);
						m_oCQ.Add(oCurrentOpenQuote.QuotationID, oCQ);
						Form_UpdateTheWorld(oCQ.oCurrentOpenQuote);
						DoOrder(oCurrentOpenQuote, false, true, false, true);
						m_oQuoteControl.RemoveQuote(oCurrentOpenQuote.QuotationID);
						m_oCQ.Remove(oCurrentOpenQuote.QuotationID);
					}
					else {
						Cursor.Current = Cursors.Default;
					}
				}
			}
		}

		/// <summary>
		/// The class is built with no arguments. If it also supports ordering, CustomProcessDoOrder
		/// is subscribed, and an exception during that subscription still returns the form.
		/// </summary>
		private ICustomProcess CreateCustomForm() {
		
			ICustomProcess form = null;
			if(AppObject.AppConfig.SpecialOrderAssembly.Length > 0 && AppObject.AppConfig.SpecialOrderClass.Length > 0) {

				try {

					string sAssembly = AppObject.AppConfig.SpecialOrderAssembly;
					string sClassName = AppObject.AppConfig.SpecialOrderClass;

					// load the assembly
					Assembly pa = Assembly.Load(sAssembly);

					if(pa != null) {
						object o = pa.CreateInstance(sClassName, true, BindingFlags.Default, null, null, null, null);

						if(o != null) {
							form = o as ICustomProcess;
							if(form != null) {  
								try {
									ICustomProcessForOrdering oicpfo = form as ICustomProcessForOrdering;
									if(oicpfo != null) {
										oicpfo.AddEventOnQuoteReadyForOrder(new OnQuoteReadyForOrder(this.CustomProcessDoOrder));
									}
								} catch {
								}
								return form;
							}
						}
					}
				}
				catch {}
			}

			return new FormSpecialOrder();
		}

		/// <summary>
		/// Same loading pattern, using SpecialOrderReadOnlyClass, with FormSpecialOrderReadOnly as
		/// the fallback.
		/// </summary>
		private ICustomProcessReadOnly CreateCustomFormReadOnly() {
		
			ICustomProcessReadOnly form = null;
			if(AppObject.AppConfig.SpecialOrderAssembly.Length > 0 && AppObject.AppConfig.SpecialOrderReadOnlyClass.Length > 0) {

				try {

					string sAssembly = AppObject.AppConfig.SpecialOrderAssembly;
					string sClassName = AppObject.AppConfig.SpecialOrderReadOnlyClass;

					// load the assembly
					Assembly pa = Assembly.Load(sAssembly);

					if(pa != null) {
						object o = pa.CreateInstance(sClassName, true, BindingFlags.Default, null, null, null, null);

						if(o != null) {
							form = o as ICustomProcessReadOnly;
							if(form != null) {                                
								return form;
							}
						}
					}
				}
				catch {}
			}

			return new FormSpecialOrderReadOnly();
		}
	}
}
