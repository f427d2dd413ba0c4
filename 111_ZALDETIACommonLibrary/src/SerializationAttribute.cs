namespace ZALDETIA.CommonLibrary
{

    /// <summary>   Attribute to describe methods associated with serialization. </summary>
    [System.AttributeUsage(System.AttributeTargets.Property)]
    public class SerializationAttribute : System.Attribute
    {
        /// <summary>   Gets or sets a value indicating whether this property is visible. </summary>
        /// <value> true if visible, false if not. </value>
        public bool Visible { get; set; } = true;
        /// <summary>   Gets or sets a value indicating whether the cdata should be used. </summary>
        /// <value> true if CDATA, false if not. </value>
        public bool CDATA { get; set; } = true;
        /// <summary>   Constructor. </summary>
        /// <param name="Visible">  true to visible. </param>
        /// <param name="CDATA">    true to cdata. </param>
        public SerializationAttribute(bool Visible, bool CDATA)
        {
            this.Visible = Visible;
            this.CDATA = CDATA;
        }
        /// <summary>   Constructor. </summary>
        /// <param name="Visible">  true to visible. </param>
        public SerializationAttribute(bool Visible)
        {
            this.Visible = Visible;
        }
    }
}
