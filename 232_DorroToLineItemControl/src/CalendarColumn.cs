/*
 * Defines a grid column whose cells are CalendarCell instances and which stores a minimum and
 * maximum date; nothing in this class checks or uses those bounds.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using System.Reflection;


namespace DorroTo.LineItemControl
{
  class CalendarColumn : DataGridViewColumn
  {
    #region Private Member Variables
    DateTime m_dtMinDate;
    DateTime m_dtMaxDate;
    #endregion

    public CalendarColumn() : base(new CalendarCell())
    {
    }

        #region Properties
        public override DataGridViewCell CellTemplate
    {
      get
      {
        return base.CellTemplate;
      }
      set
      {
        // Null passes; otherwise the value's runtime type must be one a CalendarCell can be
        // assigned to, or an InvalidCastException is raised.
        if (value != null &&
            !value.GetType().IsAssignableFrom(typeof(CalendarCell)))
        {
          throw new InvalidCastException("Must be a CalendarCell");
        }
        base.CellTemplate = value;
      }
    }

    public DateTime MaxDate
    {
      get
      {
        return m_dtMaxDate;
      }
      set
      {
        m_dtMaxDate = value;
      }
    }

    public DateTime MinDate
    {
      get
      {
        return m_dtMinDate;
      }
      set
      {
        m_dtMinDate = value;
      }
    }
    #endregion

    private void InitializeComponent()
    {
        
    }
  }
}
