/*
 * ArrayList of RegisteredApplication entries. Its indexer casts on read, so an element of another
 * type read through it throws InvalidCastException.
 */
using System.Collections; 
	
namespace DorroTo.RenderControl.DrawDXF.Autocad		
{
    public class RegisteredApplicationList : ArrayList
    {
        public new RegisteredApplication this[int indexin]
        {
            get { return (RegisteredApplication)base[indexin]; }
            set { base[indexin] = value; }
        }

        public RegisteredApplicationList() : base()
        { }
    }
    
}
