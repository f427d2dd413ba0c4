/*
 * Wraps a failure during a table copy and keeps the source location, target location and table
 * name both as properties and inside the message text. The three values also pass through runtime
 * serialization. GetObjectData stores them under fixed keys after the base exception data, and the
 * protected constructor reads the same keys back, so the key strings in the two places must stay
 * identical.
 */
using System;
using System.Text;

namespace ZALDETIA.IDataAccess
{
    [Serializable]
    public class CopyTableException : Exception
    {
        #region Properties

        public String SourceLocation { get; private set; }
        public String TargetLocation { get; private set; }
        public String TableName { get; private set; }

        #endregion Properties

        #region Methods

        #region Initialization

        /// <summary>
        /// The format puts tableName first even though it is the third parameter. For example,
        /// table Orders copied from A to B gives "Error when copying Orders from A to B".
        /// </summary>
        public CopyTableException(String sourceLocation, String targetLocation, 
			String tableName, Exception innerException)
			: base(String.Format("Error when copying {0} from {1} to {2}", 
			tableName, sourceLocation, targetLocation), innerException)
        {
            this.SourceLocation = sourceLocation;
            this.TargetLocation = targetLocation;
            this.TableName = tableName;
        }

        protected CopyTableException(System.Runtime.Serialization.SerializationInfo info, 
            System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            // When info is null the reading is skipped and the three properties stay unset.
            if (info != null)
            {
                this.SourceLocation = info.GetString("SourceLocation");
                this.TargetLocation = info.GetString("TargetLocation");
                this.TableName = info.GetString("TableName");
            }
        }

        #endregion Initialization

        /// <summary>
        /// Serialization for exceptions. Called when remoting.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, 
            System.Runtime.Serialization.StreamingContext context)
        {
            // Base data is written first, so the inherited message and inner exception are kept
            // alongside the three extra values.
            base.GetObjectData(info, context);

            if (info != null)
            {
                info.AddValue("SourceLocation", this.SourceLocation);
                info.AddValue("TargetLocation", this.TargetLocation);
                info.AddValue("TableName", this.TableName);
            }
        }

        #endregion Methods
    }
}
