/*
 * A cached window set image record that implements IInfoLinkEntity. It stores three info-link
 * strings and reports whether each one has a value.
 */
using ZALDETIA.CommonLibrary;
using System;

namespace WeltaRia.Data
{
    //This class mirrors the one in BrandConfig but provide fewer methods that are required.
    internal class CachedWindowSetImage : IInfoLinkEntity
    {
        /// <summary>
        /// The three info-link backing fields start as empty strings, so the getters return empty
        /// rather than null unless a caller assigns null.
        /// </summary>
        private string _InfoLinkUrl = "";

        private string _InfoLinkIconURL = "";

        private string _InfoLinkToolTipMessage = "";

        public int WindowSetID { get; set; }
        public int Order { get; set; }
        public Byte[] ImageBytes { get; set; }
        public string Name { get; set; }

        public string InfoLinkURL
        {
            get { return _InfoLinkUrl; }
            set { _InfoLinkUrl = value; }
        }

        public string InfoLinkIconURL
        {
            get { return _InfoLinkIconURL; }
            set { _InfoLinkIconURL = value; }
        }

        public string InfoLinkToolTipMessage
        {
            get { return _InfoLinkToolTipMessage; }
            set { _InfoLinkToolTipMessage = value; }
        }

        /// <summary>
        /// String.IsNullOrEmpty treats null and empty alike, so a link assigned "" still reports as
        /// undefined; the two checks below follow the same rule.
        /// </summary>
        public bool InfoLinkDefined()
        {
            return !String.IsNullOrEmpty(InfoLinkURL);
        }

        public bool InfoLinkIconDefined()
        { 
            return !String.IsNullOrEmpty(InfoLinkIconURL);
        }

        public bool InfoLinkToolTipMessageDefined()
        {
            return !String.IsNullOrEmpty(InfoLinkToolTipMessage);
        }
    }
}
