/*
 * Pairs a display name with a handler of the nested delegate type, so a caller can describe a menu
 * entry and the action it runs.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class CustomerCPMenuOption
    {
        private MenuOptionClickEvent m_clickEvent;

        #region Delegates

        public delegate void MenuOptionClickEvent(System.Object sender, EventArgs e);

        #endregion

        #region Properties

        public string Name { get; set; }
        public MenuOptionClickEvent ClickEvent { get { return m_clickEvent; } set { m_clickEvent = value; } }

        #endregion
    }
}
